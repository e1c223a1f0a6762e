' Handles mouse movement on the drawing page when no button is pressed, and draws the live preview
' for whichever drawing mode is active. ActionMouseMoveButtonNone picks a cursor or runs a point
' search, then DrawActionShape draws the shape being built and DrawActionMeasureLine draws the
' measurement line. ActionMouseMovePoint does the same snapping for function-point placement while
' a shape is pressed. Each preview follows one order: ClearWindowSurface, search and snap the
' point, draw on _mouseActionDrawArgs.Device, then RefreshWindowSurface. The snapped result is
' written back into _actionMouseMoveLocation, which the drawing step then reads.
Imports System.Windows.Forms

Partial Public NotInheritable Class SdoPage
    Implements IDisposable





#Region "ウィンドウ操作"

#Region "マウスアクション 操作"

    ''' <summary>
    ''' マウス移動 無印操作時の処理
    ''' </summary>
    ''' <param name="e">マウスイベントパラメータ</param>
    ''' <remarks>
    ''' </remarks>
    Private Sub [ActionMouseMoveButtonNone](ByVal e As MouseEventArgs)
        ' The method branches first on _actionMode. Only the 選択 branch uses the edit-handle
        ' search; every other mode either sets a drawing cursor or draws a snapped preview.
        Dim device As SdoDevice = _mouseActionDrawArgs.Device

        Select Case _actionMode

            ' In 選択 mode nothing is drawn. Only the cursor changes, and only when hand scrolling
            ' is off and AllowShapeMove is set, so the cursor a scroll has set is left alone.
            Case SdoActionModes.選択
                '■図形関係■
                If _handScrolling = False AndAlso
                        Me.AllowShapeMove = True Then
                    Dim editHandle As New SdoShapeEditHandle
                    ' SearchEditHandle fills editHandle by reference and returns the selected
                    ' shape whose handle lies under _mouseMoveLocation. When no handle is hit it
                    ' returns Nothing, and the default cursor is kept.
                    Dim shape As SdoShape = _selection.SearchEditHandle(
                        _mouseMoveLocation, editHandle)
                    'マウスカーソル
                    Dim tmp As Cursor = SdoConstants.DefaultCursor
                    If shape IsNot Nothing Then
                        Select Case editHandle.HandleType
                            ' The eight resize handles get a double-arrow cursor that follows the
                            ' shape's rotation. Any other handle type gets
                            ' ObjectHandleEnterCursor.
                            Case SdoShapeEditHandleTypes.左上,
                                 SdoShapeEditHandleTypes.上中,
                                 SdoShapeEditHandleTypes.右上,
                                 SdoShapeEditHandleTypes.左中,
                                 SdoShapeEditHandleTypes.右中,
                                 SdoShapeEditHandleTypes.左下,
                                 SdoShapeEditHandleTypes.下中,
                                 SdoShapeEditHandleTypes.右下
                                ' index selects one of four resize cursors: 0 is SizeNESW, 1 is
                                ' SizeNS, 2 is SizeNWSE and 3 is SizeWE. Opposite handles share a
                                ' cursor because they drag along the same axis.
                                Dim index As Integer = 0
                                Select Case editHandle.HandleType
                                    Case SdoShapeEditHandleTypes.左上, SdoShapeEditHandleTypes.右下
                                        index = 2
                                    Case SdoShapeEditHandleTypes.上中, SdoShapeEditHandleTypes.下中
                                        index = 1
                                    Case SdoShapeEditHandleTypes.右上, SdoShapeEditHandleTypes.左下
                                        index = 0
                                    Case SdoShapeEditHandleTypes.左中, SdoShapeEditHandleTypes.右中
                                        index = 3
                                End Select
                                ' Each 45-degree step of the angle turns the cursor one position,
                                ' and the pattern repeats every 180 degrees. Values at or below
                                ' 22.5, including negative ones, add nothing. An angle above 337.5
                                ' matches no case and also adds nothing.
                                Select Case shape.Angle
                                    Case <= 22.5#
                                        index += 0
                                    Case <= 67.5#
                                        index += 1
                                    Case <= 112.5#
                                        index += 2
                                    Case <= 157.5#
                                        index += 3
                                    Case <= 202.5#
                                        index += 0
                                    Case <= 247.5#
                                        index += 1
                                    Case <= 292.5#
                                        index += 2
                                    Case <= 337.5#
                                        index += 3
                                End Select
                                ' The largest sum is 3 + 3 = 6, so one subtraction of 4 keeps
                                ' index within 0 to 3. Example: handle 左上 gives 2, and Angle 100
                                ' adds 2; the sum 4 becomes 0, which selects SizeNESW.
                                If index > 3 Then
                                    index -= 4
                                End If
                                Select Case index
                                    Case 0
                                        tmp = Cursors.SizeNESW
                                    Case 1
                                        tmp = Cursors.SizeNS
                                    Case 2
                                        tmp = Cursors.SizeNWSE
                                    Case 3
                                        tmp = Cursors.SizeWE
                                    Case Else
                                End Select
                            Case Else
                                tmp = SdoConstants.ObjectHandleEnterCursor
                        End Select
                    End If
                    ' The cursor is set on every move, so it falls back to the default as soon as
                    ' the pointer leaves a handle.
                    _windowPictureBox.Cursor = tmp
                End If

            Case Else
                ' Drawing and region modes show their own cursor, under the same hand-scroll and
                ' AllowShapeMove guard as 選択 mode.
                If _handScrolling = False AndAlso
                        Me.AllowShapeMove = True Then
                    If _actionMode = SdoActionModes.領域 Then
                        _windowPictureBox.Cursor = SdoConstants.CreateRegionCursor
                    Else
                        _windowPictureBox.Cursor = SdoConstants.CrossCursor
                    End If
                End If

                ' A second Select picks the preview behaviour. Modes not listed here only get the
                ' cursor change above.
                Select Case _actionMode
                    Case SdoActionModes.折線, SdoActionModes.長方形の線分,
                         SdoActionModes.円弧, SdoActionModes.単線, SdoActionModes.円弧2,
                         SdoActionModes.長方形, SdoActionModes.円, SdoActionModes.楕円,
                         SdoActionModes.計測
                        '■図形で開始位置があるもの■
                        If _activeActionShape IsNot Nothing Then
                            ' In right-angle mode the line is forced horizontal or vertical from
                            ' the press point, whichever axis moved further. Example: pressed at
                            ' (0,0) and moved to (10,3); |10| >= |3|, so the point becomes (10,0).
                            ' This only applies once a shape has been started.
                            If (_actionMode = SdoActionModes.折線) OrElse
                                (_actionMode = SdoActionModes.単線) Then
                                If Me.Root.RightAngleActionMode Then
                                    '直角作図モード
                                    If Math.Abs(_actionMouseMoveLocation.X - _actionMouseDownLocation.X) >=
                                            Math.Abs(_actionMouseMoveLocation.Y - _actionMouseDownLocation.Y) Then
                                        _actionMouseMoveLocation.Y = _actionMouseDownLocation.Y
                                    Else
                                        _actionMouseMoveLocation.X = _actionMouseDownLocation.X
                                    End If
                                End If
                            End If
                        End If

                        ' The overlay is cleared before the search, so a snap mark or preview from
                        ' the previous move never stays on screen.
                        Me.ClearWindowSurface()
                        ' The press point takes part in the search only when a shape is already
                        ' under construction. The right-angle flag is passed for 折線 and 単線 only,
                        ' so the search can respect the constraint applied above.
                        Dim SearchPointDatas As New SdoSearchPointDatas With {
                            .SearchPrevPoint = _actionMouseDownLocation,
                            .SearchPrevPointFlag = (_activeActionShape IsNot Nothing),
                            .SearchPoint = _actionMouseMoveLocation,
                            .RightAngleActionMode = If(_actionMode = SdoActionModes.折線 OrElse
                                _actionMode = SdoActionModes.単線,
                                Me.Root.RightAngleActionMode, False),
                            .NormalPointSearch = True,
                            .GridLineSearch = True,
                            .FunctionPointSearch = True,
                            .RightAngleNearConnectPointSearch = True,
                            .FunctionPointType = SdoFunctionPointTypes.ConnectPoint,
                            .AllowSnaps = (If(Me.Root Is Nothing, Nothing, Me.Root.AllowSnaps))
                            }
                        Dim args As New SdoPointSearchingEventArgs(e, _actionMouseMoveLocation, SearchPointDatas, False)
                        ' When ActionSearchPointEnabled is off, no search runs and no event fires.
                        ' The point used later is then whatever the args object was constructed
                        ' with.
                        If _
                        Me.ActionSearchPointEnabled Then
                            Me.SearchPoint(SearchPointDatas, args.SearchFoundPointDatas, True)
                            Me.OnShapePointSearching(args)
                        End If
                        ' A handler that sets Cancel stops the move before the surface is
                        ' refreshed. The cleared overlay is then not pushed to the window during
                        ' this call.
                        If args.Cancel Then Exit Sub

                        ' The snap mark is drawn before the found point replaces the mouse
                        ' location, using both the requested and the found search data.
                        Call Me.DrawSearchPointSnapMark(SearchPointDatas, args.SearchFoundPointDatas)

                        'ポイントを修正
                        _actionMouseMoveLocation = args.SearchFoundPointDatas.FoundPoint

                        'ファンクションポイントの移動ポイント
                        If args.SearchFoundPointDatas.FunctionPointStatus AndAlso
                            args.SearchFoundPointDatas.Shape IsNot Nothing Then
                            ' The shape key and function point index of the snapped connect point
                            ' are recorded for later use. The field is only overwritten when a
                            ' function point is found and never cleared here, so an earlier value
                            ' can remain.
                            _actionMouseMovedFunctionPointFoundInfo = New SdoLineTipConnectionInfo(
                                args.SearchFoundPointDatas.Shape.Key,
                                args.SearchFoundPointDatas.FunctionPointIndex
                                )
                        End If

                        If _activeActionShape IsNot Nothing Then
                            Select Case Me.ActionMode
                                ' In 円 mode the radius is the distance from the press point to the
                                ' snapped point. Example: a press at (0,0) and a point at (3,4)
                                ' give Sqrt(9 + 16) = 5.
                                Case SdoActionModes.円
                                    Dim width As Double = _actionMouseMoveLocation.X - _actionMouseDownLocation.X
                                    Dim height As Double = _actionMouseMoveLocation.Y - _actionMouseDownLocation.Y
                                    _activeActionShape.Radius = Math.Sqrt((width ^ 2) + (height ^ 2))
                            End Select
                        End If

                        ' The preview is drawn after snapping, so it ends exactly on the found
                        ' point.
                        DrawActionShape()
                        RefreshWindowSurface()

                    ' Multi-vertex modes measure the right-angle constraint from
                    ' _actionMouseDownLocation, for every one of these modes and not just 直角ポリライン.
                    Case SdoActionModes.ポリライン, SdoActionModes.スプライン, SdoActionModes.直角ポリライン
                        '■図形（線）■
                        Dim rightAngleMode As Boolean = Me.Root.RightAngleActionMode
                        If (_activeActionShape IsNot Nothing) AndAlso
                            rightAngleMode Then
                            '選択図形があり、直角作図モードの時
                            If Math.Abs(_actionMouseMoveLocation.X - _actionMouseDownLocation.X) >=
                                    Math.Abs(_actionMouseMoveLocation.Y - _actionMouseDownLocation.Y) Then
                                _actionMouseMoveLocation.Y = _actionMouseDownLocation.Y
                            Else
                                _actionMouseMoveLocation.X = _actionMouseDownLocation.X
                            End If
                        End If

                        Me.ClearWindowSurface()

                        Dim SearchPointDatas As New SdoSearchPointDatas With {
                            .SearchPrevPoint = _actionMouseDownLocation,
                            .SearchPrevPointFlag = (_activeActionShape IsNot Nothing),
                            .SearchPoint = _actionMouseMoveLocation,
                            .RightAngleActionMode = rightAngleMode,
                            .NormalPointSearch = True,
                            .GridLineSearch = True,
                            .FunctionPointSearch = True,
                            .RightAngleNearConnectPointSearch = True,
                            .FunctionPointType = SdoFunctionPointTypes.ConnectPoint,
                            .AllowSnaps = (If(Me.Root Is Nothing, Nothing, Me.Root.AllowSnaps))
                            }

                        Dim args As New SdoPointSearchingEventArgs(e, _actionMouseMoveLocation, SearchPointDatas, False)
                        If ActionSearchPointEnabled Then
                            Me.SearchPoint(SearchPointDatas, args.SearchFoundPointDatas, True)
                            Me.OnShapePointSearching(args)
                        End If
                        If args.Cancel Then Exit Sub
                        ' When nothing snapped and the line already has at least three vertices,
                        ' the first vertex is checked so the pointer can close the figure onto its
                        ' start.
                        If (args.SearchFoundPointDatas.SnapType = SdoSnapTypes.None) AndAlso
                                (_activeActionShape IsNot Nothing) AndAlso
                                (_activeActionShape.Vertexes.Count >= 3) Then
                            Dim hitTestRegion As New SdoRectRegion(
                                SearchPointDatas.SearchPoint, SearchPointDatas.SearchPoint)
                            ' The search point widened by HitTestTipPointMarginPixel, converted to
                            ' world units, forms the hit box. 直角ポリライン keeps the zero-size region,
                            ' so it only closes on an exact match.
                            If _actionMode <> SdoActionModes.直角ポリライン Then
                                '直角ポリライン以外
                                Dim width As Double = (Me.ScreenDevice.GetWorldWidth(SdoConstants.HitTestTipPointMarginPixel))
                                Dim height As Double = (Me.ScreenDevice.GetWorldHeight(SdoConstants.HitTestTipPointMarginPixel))
                                hitTestRegion.X1 -= width
                                hitTestRegion.X2 += width
                                hitTestRegion.Y1 -= height
                                hitTestRegion.Y2 += height
                            End If
                            ' When the first vertex falls inside the box, the found point is
                            ' replaced by that vertex and reported as snap type 端点, so the snap
                            ' mark drawn next reflects the closure.
                            If hitTestRegion.InPoint(_activeActionShape.Vertexes.Item(0)) Then
                                args.SearchFoundPointDatas.FoundPoint = _activeActionShape.Vertexes.Item(0)
                                args.SearchFoundPointDatas.SnapType = SdoSnapTypes.端点
                            End If
                        End If

                        Call Me.DrawSearchPointSnapMark(SearchPointDatas, args.SearchFoundPointDatas)
                        'ポイントを修正
                        _actionMouseMoveLocation = args.SearchFoundPointDatas.FoundPoint

                        'ファンクションポイントの移動ポイント
                        If args.SearchFoundPointDatas.FunctionPointStatus AndAlso
                            args.SearchFoundPointDatas.Shape IsNot Nothing Then
                            _actionMouseMovedFunctionPointFoundInfo = New SdoLineTipConnectionInfo(
                                args.SearchFoundPointDatas.Shape.Key,
                                args.SearchFoundPointDatas.FunctionPointIndex
                                )
                        End If

                        DrawActionShape()
                        RefreshWindowSurface()
                    Case SdoActionModes.接続ポイント, SdoActionModes.所在ポイント
                        ' These modes only run when the selection holds exactly what
                        ' IsParentShapeOne accepts. Otherwise nothing is cleared or drawn.
                        If _selection.IsParentShapeOne = False Then Exit Select

                        Me.ClearWindowSurface()

                        Dim SearchPointDatas As New SdoSearchPointDatas With {
                            .SearchPrevPoint = _actionMouseDownLocation,
                            .SearchPrevPointFlag = False,
                            .SearchPoint = _actionMouseMoveLocation,
                            .RightAngleActionMode = False,
                            .NormalPointSearch = True,
                            .GridLineSearch = True,
                            .FunctionPointSearch = True,
                            .RightAngleNearConnectPointSearch = True
                            }
                        'ファンクションポイントの移動ポイント
                        If _actionMode = SdoActionModes.接続ポイント Then
                            ' 接続ポイント searches connect points and 所在ポイント searches location points.
                            ' Unlike the drawing modes, the previous point never takes part.
                            SearchPointDatas.FunctionPointType = SdoFunctionPointTypes.ConnectPoint
                        Else
                            SearchPointDatas.FunctionPointType = SdoFunctionPointTypes.LocationPoint
                        End If
                        SearchPointDatas.AllowSnaps = (If(Me.Root Is Nothing, Nothing, Me.Root.AllowSnaps))

                        Dim args As New SdoPointSearchingEventArgs(e, _actionMouseMoveLocation, SearchPointDatas, False)
                        If _
                        Me.ActionSearchPointEnabled Then
                            Me.SearchPoint(SearchPointDatas, args.SearchFoundPointDatas, True)
                            Me.OnShapePointSearching(args)
                        End If
                        If args.Cancel Then Exit Sub

                        Call DrawSearchPointSnapMark(SearchPointDatas, args.SearchFoundPointDatas)

                        'ポイントを修正
                        _actionMouseMoveLocation = args.SearchFoundPointDatas.FoundPoint

                        ' Only the snap mark is shown for these modes; no shape preview is drawn.
                        RefreshWindowSurface()
                    ' Paste and display-sync modes skip point searching and redraw the shapes
                    ' being moved.
                    Case SdoActionModes.貼り付け, SdoActionModes.図面間表示位置同期点
                        '■貼り付け■
                        ClearWindowSurface()
                        DrawMovingPasteShapes()
                        RefreshWindowSurface()
                End Select
        End Select
    End Sub

    ''' <summary>
    ''' 動作なし時描画
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub DrawActionShape()
        Dim device As SdoDevice = _mouseActionDrawArgs.Device
        ' These offsets from the press point are only used by the Case Else branch, which moves an
        ' edit handle by this delta.
        Dim offsetWidth As Double = _actionMouseMoveLocation.X - _actionMouseDownLocation.X
        Dim offsetHeight As Double = _actionMouseMoveLocation.Y - _actionMouseDownLocation.Y
        ' Measurement prefers the line under construction, from its first vertex to the pointer.
        ' When none is active but _activeActionShapes holds a finished one, that shape's first two
        ' vertices are drawn, so the last measurement stays visible.
        If ActionMode = SdoActionModes.計測 Then

            If _activeActionShape IsNot Nothing Then
                Me.
                    DrawActionMeasureLine(_activeActionShape.Vertexes.Item(0), _actionMouseMoveLocation)
                Exit Sub
            ElseIf _activeActionShapes.Count <> 0 Then
                Me.DrawActionMeasureLine(_activeActionShapes.First.Vertexes.Item(0), _activeActionShapes.First.Vertexes.Item(1))
                Exit Sub
            End If

        ElseIf _activeActionShape IsNot Nothing Then
            Select Case Me.ActionMode
                ' 円弧 draws either a three-point arc or, before the arc's endpoints are set, a
                ' radius line from the centre.
                Case SdoActionModes.円弧
                    Dim shape As SdoShape = _activeActionShape
                    Dim pen As System.Drawing.Pen = _mouseActionDrawArgs.DrawPen

                    ' With the centre handle, vertices 0 and 1 are the arc ends and the pointer is
                    ' a third point on the circle. GetCircleData fills the centre and radius and
                    ' returns False when no circle fits, and then nothing is drawn.
                    If _mouseDownShapeEditHandle.HandleType = SdoShapeEditHandleTypes.中心点 Then
                        '新規の描画
                        'ポイントは、円弧中心から３つのポイントのCCWを取得し、左辺を円弧の開始とする
                        Dim ptA As SdoPoint = shape.Vertexes.Item(0)
                        Dim ptB As SdoPoint = shape.Vertexes.Item(1)

                        Dim ptC As SdoPoint = _mouseMoveLocation
                        Dim Ptc0 As New SdoPoint
                        Dim circlRad As Double = 0.0

                        If SdoTools.GetCircleData(ptA, ptC, ptB, Ptc0, circlRad) Then

                            Dim pts As SdoPointCollection = Nothing
                            ' CCW decides the arc's direction. When it returns 1 the start and end
                            ' are swapped, so CreateArcPoints always gets the ends in the order
                            ' this code expects.
                            If SdoTools.CCW(ptA, ptB, ptC) = 1 Then
                                '反時計回りならば逆転
                                pts = SdoTools.CreateArcPoints(Ptc0, circlRad, ptB, ptA,
                                    shape.CircleDivMinCount, shape.CircleDivMaxLineLength)
                            Else
                                pts = SdoTools.CreateArcPoints(Ptc0, circlRad, ptA, ptB,
                                    shape.CircleDivMinCount, shape.CircleDivMaxLineLength)
                            End If
                            ' Exceptions thrown while drawing the preview are swallowed, so a
                            ' failed draw leaves a blank preview instead of stopping mouse
                            ' handling.
                            Try
                                device.DrawLines(pen, pts)
                            Catch
                            End Try
                        End If
                    Else
                        Try
                            device.DrawLine(pen, shape.Center, _actionMouseMoveLocation)
                        Catch
                        End Try
                    End If
                    shape = Nothing

                ' 円弧2 uses vertex 1 as the centre and vertex 0 as the start. The radius is their
                ' distance, and the pointer's angle sets the sweep.
                Case SdoActionModes.円弧2
                    Dim shape As SdoShape = _activeActionShape
                    Dim pen As System.Drawing.Pen = _mouseActionDrawArgs.DrawPen

                    If _mouseDownShapeEditHandle.HandleType = SdoShapeEditHandleTypes.終点 Then
                        Dim ptS As SdoPoint = shape.Vertexes.Item(1)
                        Dim ptE As SdoPoint = shape.Vertexes.Item(0)
                        Dim radiusValue As Double = SdoTools.GetPointDistance(ptS, ptE)

                        ' eshft is the start angle and spos the pointer angle, both from
                        ' GetLineAngle around the centre and compared in the same unit as
                        ' SdoMath.Degrees360.
                        Dim eshft As Double = SdoTools.GetLineAngle(ptS, ptE)
                        Dim spos As Double = SdoTools.GetLineAngle(ptS, _actionMouseMoveLocation)

                        Dim drawOk As Boolean = False

                        ' The direction may only change while the pointer is within half of
                        ' Degrees45 on either side of the start angle. When that window crosses
                        ' zero, the OrElse branch tests both ends of the wrapped range.
                        If (eshft - (SdoMath.Degrees45 / 2)) > 0 Then
                            If (eshft - (SdoMath.Degrees45 / 2) <= spos) AndAlso
                                    (spos <= (eshft + (SdoMath.Degrees45 / 2))) Then
                                drawOk = True
                            End If
                        Else
                            If (SdoMath.RepairRadians(eshft - (SdoMath.Degrees45 / 2)) <= spos) AndAlso
                                    (spos <= SdoMath.Degrees360) OrElse
                                    (0 <= spos) AndAlso (spos <= (eshft + (SdoMath.Degrees45 / 2))) Then
                                drawOk = True
                            End If
                        End If

                        ' Both points are rotated by -eshft around the centre, so the start lies
                        ' on the reference axis. The pointer's Y relative to it gives the side,
                        ' stored in DrawArc2_isRightRotation. The stored value persists, so
                        ' outside the window the last chosen direction still applies.
                        If drawOk Then
                            Dim work_drawArc2_isRightRotation As Boolean = DrawArc2_isRightRotation
                            Dim ptW As SdoPoint = ptE.ToRotation(ptS, -eshft)
                            Dim ptM As SdoPoint = _actionMouseMoveLocation.ToRotation(ptS, -eshft)

                            If ptW.Y >= ptM.Y Then
                                work_drawArc2_isRightRotation = True
                            Else
                                work_drawArc2_isRightRotation = False
                            End If
                            DrawArc2_isRightRotation = work_drawArc2_isRightRotation

                        End If

                        ' For the right-hand direction start and end swap, so the arc is always
                        ' built from the first angle to the second.
                        If DrawArc2_isRightRotation Then
                            Dim ws As Double = eshft
                            eshft = spos
                            spos = ws
                        End If

                        Dim size As Double = 0.0

                        ' size is the sweep in degrees, rounded to one decimal. Example without
                        ' wrap: start 30 and end 100 give 70. With wrap: start 300 and end 20 give
                        ' 60 + 20 = 80.
                        If (eshft < spos) Then
                            Dim WW As Double = Math.Round(SdoMath.Degrees(eshft), 1)
                            size = SdoTools.RoundAngleDegrees(Math.Round(SdoMath.Degrees(spos), 1) - WW)
                        Else
                            Dim WW As Double = Math.Round(SdoMath.Degrees(SdoMath.Degrees360 - eshft), 1)
                            Dim WW2 As Double = Math.Round(SdoMath.Degrees(spos), 1)
                            size = SdoTools.RoundAngleDegrees(WW + WW2)
                        End If

                        ' The arc points are built from the possibly swapped angles and drawn
                        ' together with a radius line to the pointer.
                        Dim arcPts As SdoPointCollection =
                            SdoTools.CreateArcPoints(ptS, radiusValue, eshft, spos,
                            shape.CircleDivMinCount, shape.CircleDivMaxLineLength)
                        Try
                            device.DrawLines(pen, arcPts)
                            device.DrawLine(pen, shape.Center, _actionMouseMoveLocation)

                            ' The label shows the sweep with one decimal and a degree sign, for
                            ' example 80.0°.
                            Dim WW As String = size.ToString("F" & 1.ToString)
                            Dim str_C As String = String.Format("{0}°", WW)

                            Dim stSize As System.Drawing.SizeF = device.MeasureString(str_C, OwnerContainer.Font)

                            ' The text is shifted by half its measured size so it is centred on
                            ' the computed spot, then placed just outside the radius along the end
                            ' angle that matches the current direction.
                            Dim ppp As SdoPoint =
                                ptS.ToOffset(-device.GetWorldWidth(stSize.Width / 2),
                                device.GetWorldWidth(stSize.Height / 2))

                            Dim pp As SdoPoint =
                                SdoTools.GetCircleOnPoint(ppp, radiusValue + device.GetWorldWidth(stSize.Width / 2),
                                                      If(DrawArc2_isRightRotation, eshft, spos))

                            Call device.DrawString(str_C, OwnerContainer.Font, pen.Brush, pp)
                        Catch
                        End Try
                    Else
                        Try
                            device.DrawLine(pen, shape.Center, _actionMouseMoveLocation)
                        Catch
                        End Try
                    End If
                    shape = Nothing

                ' Each existing segment is drawn, followed by a rubber-band segment from the last
                ' vertex to the snapped pointer.
                Case SdoActionModes.ポリライン
                    Dim pen As System.Drawing.Pen = _mouseActionDrawArgs.DrawPen
                    Dim pts As SdoPointCollection = _activeActionShape.Vertexes

                    For index As Integer = 0 To pts.Count - 2
                        device.DrawLine(pen, pts.Item(index), pts.Item(index + 1))
                    Next
                    device.DrawLine(pen, pts.Item(pts.Count - 1), _actionMouseMoveLocation)
                    pts = Nothing

                ' 直角ポリライン previews the next leg as up to three axis-aligned segments bent around
                ' the midpoint between the last vertex and the pointer.
                Case SdoActionModes.直角ポリライン
                    Dim pen As System.Drawing.Pen = _mouseActionDrawArgs.DrawPen
                    Dim pts As SdoPointCollection = _activeActionShape.Vertexes
                    Dim pt0, pt1, pt2, pt3 As SdoPoint
                    For index As Integer = 0 To pts.Count - 2
                        device.DrawLine(pen, pts.Item(index), pts.Item(index + 1))
                    Next
                    pt0 = pts.Item(pts.Count - 1)
                    pt1 = _actionMouseMoveLocation
                    'イメージ矩形
                    Dim pt As New SdoPoint((pt0.X + pt1.X) / 2, (pt0.Y + pt1.Y) / 2)
                    pt2 = pt
                    pt3 = pt
                    'スクリーン上単体幅
                    If device.GetDeviceWidth(SdoTools.GetPointDistance(pt0, pt1)) <= 32 Then
                        ' Within 32 device pixels of the last vertex the bend direction is reset,
                        ' so the user can choose a new direction by moving back near the vertex.
                        _rightAnglePolylineDrawModes = SdoRightAnglePolylineShape.DrawModes.None
                    End If
                    ' The direction is only chosen while unset, then kept. Pointer angles of 45 to
                    ' 135 or 225 to 315 degrees select YType, and any other angle selects XType.
                    If _rightAnglePolylineDrawModes = SdoRightAnglePolylineShape.DrawModes.None Then
                        '現在の位置から描画チェンジ　場所と方向による
                        'XかYの位置判定を行う。
                        Dim radian As Double = SdoMath.Degrees(
                            SdoTools.GetLineAngle(pt0, pt1))
                        If (radian >= 45.0R AndAlso radian < 135.0R) OrElse
                            (radian >= 225.0R AndAlso radian < 315.0R) Then
                            'Y位置ベース
                            _rightAnglePolylineDrawModes =
                                SdoRightAnglePolylineShape.DrawModes.YType
                        Else
                            _rightAnglePolylineDrawModes =
                                SdoRightAnglePolylineShape.DrawModes.XType
                        End If
                    End If
                    ' XType bends at the midpoint's X. Example: last vertex (0,0) and pointer
                    ' (10,4) give the path (0,0), (5,0), (5,4), (10,4). YType bends at the
                    ' midpoint's Y in the same way.
                    If _rightAnglePolylineDrawModes =
                            SdoRightAnglePolylineShape.DrawModes.XType Then
                        'X位置ベース
                        pt2.Y = pt0.Y
                        pt3.Y = pt1.Y
                    Else
                        pt2.X = pt0.X
                        pt3.X = pt1.X
                    End If

                    ' When both bend points coincide, for example XType with equal Y values, a
                    ' single straight line is drawn.
                    If pt2.Identical(pt3) Then
                        device.DrawLine(pen, pt0, pt1)
                    Else
                        device.DrawLine(pen, pt0, pt2)
                        device.DrawLine(pen, pt2, pt3)
                        device.DrawLine(pen, pt3, pt1)
                    End If
                    pts = Nothing


                ' スプライン redraws the stored curve and then previews the last part through the
                ' pointer.
                Case SdoActionModes.スプライン
                    Dim device_DrawArg As System.Drawing.Pen = _mouseActionDrawArgs.DrawPen
                    Dim Cnt As Integer = _activeActionShape.Vertexes.Count

                    ' With a single vertex only a straight line to the pointer is drawn.
                    If Cnt > 1 Then
                        ' The preview is not drawn when the pointer sits exactly on the last
                        ' vertex.
                        If _
                            (_activeActionShape.Vertexes.Item(Cnt - 1).Identical(
                                _actionMouseMoveLocation)) Then
                            Exit Sub
                        End If

                        For i As Integer = 1 To _activeActionShape.WorkDatas.Count - 100 - 1
                            device.DrawLine(device_DrawArg,
                                            _activeActionShape.WorkDatas.Item(i - 1),
                                            _activeActionShape.WorkDatas.Item(i))
                        Next i

                        ' pp holds the control points in order: up to three previous vertices,
                        ' then the pointer twice. pp(0) repeats pp(1) when no earlier vertex
                        ' exists. Example with two vertices: v0, v0, v1, pointer, pointer.
                        Dim pp(4) As SdoPoint

                        Dim j As Integer = 1
                        ' With three or more vertices the array grows to six entries, so one more
                        ' earlier vertex is included.
                        If Cnt > 2 Then
                            ReDim pp(5)
                            pp(j) = _activeActionShape.Vertexes.Item(Cnt - 3)
                            j += 1
                        End If
                        pp(j) = _activeActionShape.Vertexes.Item(Cnt - 2)
                        pp(j + 1) = _activeActionShape.Vertexes.Item(Cnt - 1)
                        pp(j + 2).X = _actionMouseMoveLocation.X
                        pp(j + 2).Y = _actionMouseMoveLocation.Y
                        If Cnt > 3 Then
                            pp(0) = _activeActionShape.Vertexes.Item(Cnt - 4)
                        Else
                            pp(0) = pp(1)
                        End If
                        pp(j + 3) = pp(j + 2)

                        ' Each run of four consecutive control points is converted by
                        ' GetBezierCvt, giving Length - 3 curve sections. Two vertices give two
                        ' sections.
                        For i As Integer = 1 To (pp.Length - 1) - 2
                            Dim p4 As SdoPoint4 = SdoTools.GetBezierCvt(pp(i - 1), pp(i),
                                                                        pp(i + 1), pp(i + 2))
                            Dim p1 As New SdoPoint(p4.X1, p4.Y1)
                            Dim p2 As SdoPoint
                            ' Each section is sampled at t = 1/25 through 25/25 and joined with 25
                            ' straight segments, starting from the converted first point.
                            For t As Integer = 1 To Int(25.0) '0から1の範囲で1/25ずつ作業
                                p2 = SdoTools.GetBezierData(p4, t / 25)
                                device.DrawLine(device_DrawArg, p1, p2)
                                p1 = p2
                            Next t
                        Next i

                    Else
                        device.DrawLine(device_DrawArg,
                                        _activeActionShape.Vertexes.Item(0),
                                        _actionMouseMoveLocation)
                    End If
                Case Else
                    ' Other modes delegate to the shape, which draws its edit handle moved by the
                    ' offset from the press point.
                    _activeActionShape.DrawEditHandleMoving(_mouseActionDrawArgs,
                        _mouseDownShapeEditHandle, offsetWidth, offsetHeight)
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Draws in device pixels straight on device.Graph: a thick line between the two world points
    ''' and a thin tick across each end.
    ''' </summary>
    Private Sub DrawActionMeasureLine(ByVal startPoint As SdoPoint, ByVal endPoint As SdoPoint)
        Dim device As SdoDevice = _mouseActionDrawArgs.Device
        ' Both pens are created here and disposed at the end of the method.
        Dim pen As New System.Drawing.Pen(System.Drawing.Color.Blue, 3)
        Dim penEx As New System.Drawing.Pen(System.Drawing.Color.Blue, 1)

        Dim s As Double = SdoMath.Radians(90)

        ' Converting to device points first keeps the tick length constant on screen at any zoom.
        Dim sp As System.Drawing.Point = device.GetDevicePoint(startPoint)
        Dim ep As System.Drawing.Point = device.GetDevicePoint(endPoint)

        ' a is the on-screen line angle. Adding and subtracting s, which is 90 degrees in radians,
        ' turns tick points perpendicular to the line.
        Dim a As Double = SdoTools.GetLineAngle(New SdoPoint(sp), New SdoPoint(ep))
        ' The points 16 pixels to the right of each end are turned with GetRotationPoint by a+s
        ' and a-s. This gives the two end points of the tick across the line at that end.
        Dim p1 As New SdoPoint(sp.X + 16.0F, sp.Y)
        Dim p2 As New SdoPoint(ep.X + 16.0F, ep.Y)
        Dim pc(1) As System.Drawing.Point
        Dim pw1 As SdoPoint
        pw1 = New SdoPoint(sp)
        pw1 = SdoTools.GetRotationPoint(p1, pw1, a + s)
        pc(0) = pw1.ToPoint

        pw1 = New SdoPoint(sp)
        pw1 = SdoTools.GetRotationPoint(p1, pw1, a - s)
        pc(1) = pw1.ToPoint

        Dim pd(1) As System.Drawing.Point
        pw1 = New SdoPoint(ep)
        pw1 = SdoTools.GetRotationPoint(p2, pw1, a + s)
        pd(0) = pw1.ToPoint

        pw1 = New SdoPoint(ep)
        pw1 = SdoTools.GetRotationPoint(p2, pw1, a - s)
        pd(1) = pw1.ToPoint

        ' The ticks are drawn with the 1-pixel pen and the main line with the 3-pixel pen.
        device.Graph.DrawLine(penEx, pc(0), pc(1))
        device.Graph.DrawLine(penEx, pd(0), pd(1))

        device.Graph.DrawLine(pen, sp, ep)

        pen.Dispose()
        penEx.Dispose()

    End Sub


    ''' <summary>
    ''' マウス移動 ポイント選択時の処理
    ''' </summary>
    ''' <param name="e">マウスイベントパラメータ</param>
    ''' <remarks>
    ''' </remarks>
    Private Sub [ActionMouseMovePoint](ByVal e As MouseEventArgs)

        ' Runs only while a shape was pressed on one of its function points, that is with an index
        ' of zero or more. Otherwise the move does nothing.
        If Not ((_mouseDownShape Is Nothing)) AndAlso
                _mouseDownShapeFunctionPointIndex >= 0 Then

            ' The search is set up as in the 接続ポイント and 所在ポイント preview, with the previous point
            ' excluded. The point type follows the current mode.
            Dim device As SdoDevice = _mouseActionDrawArgs.Device

            '移動マークを再描画
            Me.ClearWindowSurface()

            'ポイント検索
            Dim SearchPointDatas As New SdoSearchPointDatas With {
                .SearchPrevPoint = _actionMouseDownLocation,
                .SearchPrevPointFlag = False,
                .SearchPoint = _actionMouseMoveLocation,
                .RightAngleActionMode = False,
                .NormalPointSearch = True,
                .GridLineSearch = True,
                .FunctionPointSearch = True,
                .RightAngleNearConnectPointSearch = True
                }
            'ファンクションポイントの移動ポイント
            If _actionMode = SdoActionModes.接続ポイント Then
                SearchPointDatas.FunctionPointType = SdoFunctionPointTypes.ConnectPoint
            Else
                SearchPointDatas.FunctionPointType = SdoFunctionPointTypes.LocationPoint
            End If
            SearchPointDatas.AllowSnaps = (If(Me.Root Is Nothing, Nothing, Me.Root.AllowSnaps))

            Dim args As New SdoPointSearchingEventArgs(e,
                _actionMouseMoveLocation, SearchPointDatas, False)
            If Me.ActionSearchPointEnabled Then
                Me.SearchPoint(SearchPointDatas, args.SearchFoundPointDatas, True)
                Me.OnShapePointSearching(args)
            End If
            ' A cancelling handler ends the move before the marker is drawn or the surface
            ' refreshed.
            If args.Cancel Then Exit Sub

            Call Me.DrawSearchPointSnapMark(SearchPointDatas, args.SearchFoundPointDatas)

            'ポイントを修正
            _actionMouseMoveLocation = args.SearchFoundPointDatas.FoundPoint

            '既存ポイントにかかっている場合
            Dim fillBrush As System.Drawing.Brush = _mouseActionDrawArgs.FitConnectPointBrush
            ' The marker position comes from _backDevice's world-to-pixel mapping, while the
            ' drawing goes to the action device.
            Dim DevicePoint As System.Drawing.Point =
                _backDevice.GetDevicePoint(_actionMouseMoveLocation)
            ' A filled square of side 2 × ShapeConnectPointHarfPixel + 1 is centred on the snapped
            ' point. Example: a half size of 3 gives a 7-by-7 square starting 3 pixels left of and
            ' above the point.
            device.Graph.FillRectangle(fillBrush,
                DevicePoint.X - SdoConstants.ShapeConnectPointHarfPixel,
                DevicePoint.Y - SdoConstants.ShapeConnectPointHarfPixel,
                SdoConstants.ShapeConnectPointHarfPixel * 2 + 1,
                SdoConstants.ShapeConnectPointHarfPixel * 2 + 1
                )

            ' The refresh pushes the cleared overlay, snap mark and marker to the window together.
            RefreshWindowSurface()
        End If
    End Sub

#End Region

#End Region

End Class
