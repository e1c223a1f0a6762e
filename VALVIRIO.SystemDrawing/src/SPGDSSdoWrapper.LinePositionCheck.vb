' Checks polyline edits on the active drawing page before they are committed, and cancels an edit
' that would leave a line overlapping another shape or collapsed to a point.
' LineShapePositionCheck looks at both end vertexes of each polyline in a cancellable shape event.
' When an end touches no nearby vertex or function point, it is snapped onto a close inner corner
' of a rounded-corner Tube polyline. The method then compares the polyline's segments with the
' segments of nearby shapes, warns and cancels on overlap, and cancels when all vertexes coincide.
' SdoPointCollectionPositionCheck runs the same overlap test on a bare vertex collection that
' belongs to no shape.
Imports Belnedex.CadDrawing
Imports LanguageUtility = MultiLanguageUtility.ResourceUtility
Imports VALVIRIO.SystemDrawing.Model
Imports Belnedex.DrawingObjects
Imports Belnedex.Win.Drawing

Partial Public Class SPGDSSdoWrapper
    Inherits SdoWrapperBase


#Region "Shape Remove"

    ''' <summary>
    ''' Returns True when every shape in the event passes. On the first failure it sets e.Cancel and
    ''' returns False at once, so later shapes are neither snapped nor checked. Shapes that are not
    ''' SdoPolylineShape pass unchanged.
    ''' </summary>
    Private Function LineShapePositionCheck(e As SdoCancelShapesEventArgs) As Boolean
        '確認次Line上的頂點增加時是否有與其他線段共點,如有合併頂點
        For Each Shape As SdoShape In e.ShapeList
            Dim nSdoPolylineShape As SdoPolylineShape = TryCast(Shape, SdoPolylineShape)
            If nSdoPolylineShape IsNot Nothing Then
                Dim nSdoRectRegion As SdoRectRegion = nSdoPolylineShape.RectRegion
                nSdoRectRegion.X1 -= 1
                nSdoRectRegion.X2 += 1
                nSdoRectRegion.Y1 -= 1
                nSdoRectRegion.Y2 += 1
                ' The search box is the shape's bounds widened by one unit on each side, so shapes
                ' whose outlines just touch the polyline are still found by the hit test.
                Dim nSdoShapeList As SdoShapeList = _sdoActivePage.Shapes.HitTestShapeList(nSdoRectRegion, False)
                ' When jj = 0 the first vertex is handled, with its neighbour at index 1. When jj
                ' = 1 the last vertex is handled, with its neighbour at Count - 2. The neighbour
                ' is the vertex moved later to keep the end segment straight.
                For jj As Integer = 0 To 1
                    Dim nSdoPoint As Integer = 0
                    Dim preSdoPoint As Integer = 0
                    If jj = 0 Then
                        nSdoPoint = 0
                        preSdoPoint = 1
                    Else
                        nSdoPoint = nSdoPolylineShape.Vertexes.Count - 1
                        preSdoPoint = nSdoPolylineShape.Vertexes.Count - 2
                    End If

                    Dim SdoPoint As SdoPoint = nSdoPolylineShape.Vertexes.Item(nSdoPoint)
                    Dim isConnect As Boolean = False
                    Dim CornerShape As New List(Of SdoShape)
                    For Each nNearShape As SdoShape In nSdoShapeList
                        ' The shape is excluded from its own search by comparing Key, and a
                        ' connection needs an Identical point.
                        If nNearShape.Key <> Shape.Key Then
                            Select Case nNearShape.ShapeType
                                Case SdoShapeTypes.ポリライン
                                    For vi As Integer = 0 To nNearShape.Vertexes.Count - 1
                                        Dim PolylinePoint As SdoPoint = nNearShape.Vertexes.Item(vi)
                                        If PolylinePoint.Identical(SdoPoint) Then
                                            isConnect = True
                                            Exit For
                                        End If
                                    Next
                                    ' Rounded-corner Tube polylines with more than two vertexes
                                    ' are collected as snap targets during the same scan, whether
                                    ' or not they touch the end.
                                    If TypeOf nNearShape.Tag Is Tube Then
                                        If nNearShape.Vertexes.Count > 2 AndAlso nNearShape.VertexCornerType = SdoVertexCornerTypes.丸 Then
                                            CornerShape.Add(nNearShape)
                                        End If
                                    End If
                                ' Shapes that are not polylines connect through their function
                                ' points rather than their vertexes.
                                Case Else
                                    For Each nFP As SdoFunctionPoint In nNearShape.FunctionPoints
                                        Dim nSdoPoint2 As SdoPoint = nFP.Location
                                        If nSdoPoint2.Identical(SdoPoint) Then
                                            isConnect = True
                                            Exit For
                                        End If
                                    Next
                            End Select

                            ' Once a connection is found the scan stops, and the end is left where
                            ' it is.
                            If isConnect = True Then Exit For
                        End If
                    Next

                    ' Only an end that touches nothing is snapped.
                    If isConnect = False Then
                        For Each CornerCable As SdoShape In CornerShape
                            ' Only inner vertexes are tried, since those carry the rounded
                            ' corners. The Tube's own ends are skipped.
                            For SI As Integer = 1 To CornerCable.Vertexes.Count - 2
                                Dim pnt2 As SdoPoint = CornerCable.Vertexes.Item(SI)
                                If (Not pnt2.Identical(SdoPoint)) Then
                                    Dim radaus As Single = CornerCable.VertexCornerRadius + 10
                                    ' For example, a corner at (105, 98) with VertexCornerRadius
                                    ' 20 gives a half-width of 30 and the box (75, 68)-(135, 128).
                                    ' An end at (100, 100) lies inside it and is replaced by the
                                    ' corner point.
                                    Dim pointarea As New SdoRectRegion(New SdoPoint(pnt2.X - radaus, pnt2.Y - radaus),
                                                                   New SdoPoint(pnt2.X + radaus, pnt2.Y + radaus))
                                    If SdoTools.PointInRect(pointarea, SdoPoint) Then
                                        nSdoPolylineShape.Vertexes.Item(nSdoPoint) = pnt2
                                        If Shape.ShapeType = SdoShapeTypes.ポリライン Then
                                            ' SdoPoint still holds the end's former position, so
                                            ' the angle measured is that of the old end segment.
                                            ' Angles of 45–135 or 225–315 degrees count as
                                            ' vertical, and the neighbour then takes the corner's
                                            ' X; otherwise it takes the corner's Y. This keeps the
                                            ' end segment on an axis. In the example above, a
                                            ' vertical segment moves the neighbour to X = 105.
                                            Dim angle As Double = SdoMath.RepairDegrees(SdoMath.Degrees(SdoTools.GetLineAngle(SdoPoint, nSdoPolylineShape.Vertexes.Item(preSdoPoint))))
                                            '轉換角度：結果為倍數90
                                            If (angle > 45 AndAlso angle < 135) OrElse (angle > 225 AndAlso angle < 315) Then
                                                nSdoPolylineShape.Vertexes.Item(preSdoPoint).X = pnt2.X '改變前一個點X值
                                            Else
                                                nSdoPolylineShape.Vertexes.Item(preSdoPoint).Y = pnt2.Y '改變前一個點Y值
                                            End If
                                        End If
                                        isConnect = True
                                        ' The first matching corner wins, and no other corners or
                                        ' Tubes are tried.
                                        Exit For
                                    End If
                                End If
                            Next
                            If isConnect = True Then Exit For
                        Next
                    End If
                Next

                ' Redraws the polyline after any vertexes moved by snapping.
                nSdoPolylineShape.Refresh()
            End If

            '確認次Polyline上的頂點增加時是否有與其他Polyline共線,如有合併線
            Dim nSdoPolylineShape2 As SdoPolylineShape = TryCast(Shape, SdoPolylineShape)
            If nSdoPolylineShape2 IsNot Nothing Then
                Dim nSdoRectRegion As SdoRectRegion = nSdoPolylineShape2.RectRegion
                nSdoRectRegion.X1 -= 1
                nSdoRectRegion.X2 += 1
                nSdoRectRegion.Y1 -= 1
                nSdoRectRegion.Y2 += 1
                Dim nSdoShapeList As SdoShapeList = _sdoActivePage.Shapes.HitTestShapeList(nSdoRectRegion, False)

                Dim isOverlap As Boolean = False
                For Each nNearShape As SdoShape In nSdoShapeList
                    ' Here the shape is excluded from its own search by reference rather than by
                    ' Key.
                    If nNearShape IsNot nSdoPolylineShape2 Then
                        If nNearShape.Vertexes.Count >= 2 Then
                            For Each nLine As SdoLine In nNearShape.Vertexes.ToLineList(nNearShape.Closed)
                                ' The source segment list is rebuilt for every neighbour segment,
                                ' so it reflects the vertexes as they stand after any earlier
                                ' ProccessOverlapLineVertex call.
                                Dim nLineList As List(Of SdoLine) = nSdoPolylineShape2.Vertexes.ToLineList(nSdoPolylineShape2.Closed)
                                For Each SourceLine As SdoLine In nLineList
                                    ' Zero-length segments, which come from repeated vertexes, are
                                    ' ignored.
                                    If Not SourceLine.P1.Identical(SourceLine.P2) Then
                                        ' For polylines, a SdoTools.LineOverlap hit is passed to
                                        ' ProccessOverlapLineVertex, and only a True result counts
                                        ' as overlap. The OrElse keeps an earlier True. When that
                                        ' test fails, or the shape is another type,
                                        ' Tube.LineOverlap decides instead.
                                        If nSdoPolylineShape2.ShapeType = SdoShapeTypes.ポリライン AndAlso SdoTools.LineOverlap(nLine.P1, nLine.P2, SourceLine.P1, SourceLine.P2) Then
                                            isOverlap = ProccessOverlapLineVertex(nSdoPolylineShape2.Vertexes, nLineList, SourceLine, nLine) OrElse isOverlap
                                            If isOverlap Then
                                                Exit For
                                            End If
                                        Else
                                            If Tube.LineOverlap(nLine.P1, nLine.P2, SourceLine.P1, SourceLine.P2) Then
                                                ' There is no Exit here, so the remaining source
                                                ' segments are still tested, but the outer loops
                                                ' stop.
                                                isOverlap = True
                                            End If
                                        End If
                                    End If
                                Next
                                If isOverlap Then Exit For
                            Next
                        End If
                    End If
                    If isOverlap Then Exit For
                Next

                If isOverlap Then
                    ' The user is warned with the localized message and the edit is cancelled.
                    ' Returning here skips the remaining shapes.
                    Windows.Forms.MessageBox.Show(LanguageUtility.GetInstance().GetString("D0001M0106"), Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    e.Cancel = True
                    Return False
                End If

                ' isSamePoint stays True when there are zero or one vertexes, or when every
                ' segment has zero length, for example (10,10),(10,10). Such a line is cancelled
                ' without a message. Closure here comes from Vertexes.IsClosed() rather than
                ' Closed.
                Dim isSamePoint As Boolean = True
                If nSdoPolylineShape2.Vertexes.Count > 1 Then
                    For Each SourceLine As SdoLine In nSdoPolylineShape2.Vertexes.ToLineList(nSdoPolylineShape2.Vertexes.IsClosed())
                        If Not SourceLine.P1.Identical(SourceLine.P2) Then
                            isSamePoint = False
                        End If
                    Next
                End If
                If isSamePoint Then
                    e.Cancel = True
                    Return False
                End If
            End If
        Next

        ' Reached only when no shape triggered a cancel.
        Return True
    End Function

    ''' <summary>
    ''' 確認要進行加頂點編輯，修改為曲線時是否有與其他Shape共點
    ''' </summary>
    Private Function SdoPointCollectionPositionCheck(vertexes As SdoPointCollection, shapetype As SdoShapeTypes, Optional shapeKey As Integer = -1) As Boolean
        ' The bounds of the bare vertex collection are widened by one unit, the same way as for a
        ' shape.
        Dim nSdoRectRegion As SdoRectRegion = vertexes.GetRectRegion
        nSdoRectRegion.X1 -= 1
        nSdoRectRegion.X2 += 1
        nSdoRectRegion.Y1 -= 1
        nSdoRectRegion.Y2 += 1
        Dim nSdoShapeList As SdoShapeList = _sdoActivePage.Shapes.HitTestShapeList(nSdoRectRegion, False)

        Dim isOverlap As Boolean = False
        For Each nNearShape As SdoShape In nSdoShapeList
            ' shapeKey names the shape being edited, so it is not compared with itself. With the
            ' default of -1, only shapes whose Key is -1 are skipped.
            If nNearShape.Key <> shapeKey Then
                If nNearShape.Vertexes.Count >= 2 Then
                    For Each nLine As SdoLine In nNearShape.Vertexes.ToLineList(nNearShape.Closed)
                        Dim nLineList As List(Of SdoLine) = vertexes.ToLineList(vertexes.IsClosed())
                        For Each SourceLine As SdoLine In nLineList
                            If Not SourceLine.P1.Identical(SourceLine.P2) Then
                                ' Unlike LineShapePositionCheck, a SdoTools.LineOverlap hit counts
                                ' as overlap directly, with no vertex processing and no message.
                                ' Tube.LineOverlap remains the fallback test.
                                If shapetype = SdoShapeTypes.ポリライン AndAlso SdoTools.LineOverlap(nLine.P1, nLine.P2, SourceLine.P1, SourceLine.P2) Then
                                    isOverlap = True
                                    Exit For
                                Else
                                    If Tube.LineOverlap(nLine.P1, nLine.P2, SourceLine.P1, SourceLine.P2) Then
                                        isOverlap = True
                                        Exit For
                                    End If
                                End If
                            End If
                        Next
                        If isOverlap Then Exit For
                    Next
                End If
            End If
            If isOverlap Then Exit For
        Next

        ' Returns True when no nearby segment overlaps. Reporting a False result is left to the
        ' caller.
        Return Not isOverlap
    End Function
#End Region

End Class
