'/-------------------------------------------------------------------------------------------------
''' <summary>
''' '(1次元)直角ポリライン図形のクラス
''' </summary>
''' <history>
'''      1999.08.30     作成
''' </history>
<Serializable()> Public Class SdoRightAnglePolylineShape
    Inherits SdoPolylineShape

    Public Sub New(ByVal ownerCollection As SdoShapeCollection, _
                   ByVal key As Integer, _
                   ByVal layerKey As Integer)
        MyBase.New(ownerCollection, key, layerKey)
    End Sub

    '/---------------------------------------------------------------------------------------------
    ''' <summary>
    ''' 図形種別
    ''' </summary>
    ''' <history>
    '''      1999.08.30     作成
    ''' </history>
    Public Overrides ReadOnly Property ShapeType() As SdoShapeTypes
        Get
            Return SdoShapeTypes.直角ポリライン
        End Get

    End Property

    '/---------------------------------------------------------------------------------------------
    ''' <summary>
    ''' 次元を取得する
    ''' </summary>
    ''' <history>
    '''      1999.09.04     作成
    ''' </history>
    Public Overrides ReadOnly Property ShapeDimension() As SdoShapeDimensions
        Get
            Return SdoShapeDimensions.次元1
        End Get
    End Property

    '/-------------------------------------------------------------------------------------------
    ''' <summary>
    ''' 図形編集用ハンドルの移動描画を行う
    ''' </summary>
    ''' <history>
    '''      2002.05.16     作成
    ''' </history>
    Public Overrides Sub DrawEditHandleMoving(ByVal d As SdoMouseActionDrawArgs, _
                                     ByRef editHandle As SdoShapeEditHandle, _
                                     ByVal offsetX As Double, ByVal offsetY As Double)

        ' A whole-shape move handle skips vertex editing and only previews the outline shifted by
        ' the offset.
        If editHandle.HandleType = SdoShapeEditHandleTypes.移動 Then
            DrawMoving(d, offsetX, offsetY)
            Return
        End If

        Dim device As SdoDevice = d.Device
        Dim drawVertexes As New SdoPointCollection(Vertexes)

        ' Start and end handles map to the first and last vertex and are flagged as endpoints. Any
        ' other handle uses its own VertexesPointIndex.
        Dim vertexeIndex As Integer = 0
        Dim flgEndPoint As Boolean = False
        Select Case editHandle.HandleType
            Case SdoShapeEditHandleTypes.始点
                vertexeIndex = 0
                flgEndPoint = True
            Case SdoShapeEditHandleTypes.終点
                vertexeIndex = Vertexes.Count - 1
                flgEndPoint = True
            Case Else
                vertexeIndex = editHandle.VertexesPointIndex
        End Select

        ' The target is the handle's vertex plus the drag offset. For example, vertex (10,20) with
        ' offset (5,-3) gives (15,17).
        Dim newPoint As SdoPoint = drawVertexes.Item(vertexeIndex)
        newPoint.Offset(offsetX, offsetY)

        '終端で頂点移動の場合
        If OwnerCollection.Page.IsRAPolylineMoveEndpointsAddVertexesMode AndAlso flgEndPoint Then
            Call MoveVertexePointAddVertexes(drawVertexes, vertexeIndex, newPoint)
        Else
            Call MoveVertexePoint(drawVertexes, vertexeIndex, newPoint)
        End If

        ' The edited collection is drawn segment by segment. With a single vertex the loop body
        ' does not run.
        For i As Integer = 0 To drawVertexes.Count - 2
            device.DrawLine(d.DrawPen, drawVertexes.Item(i), drawVertexes.Item(i + 1))
        Next i

        ' A closed shape gets one extra segment from the last vertex back to the first.
        If Me.Closed Then
            device.DrawLine(d.DrawPen, drawVertexes.Item(drawVertexes.Count - 1), drawVertexes.Item(0))
        End If

    End Sub

    '/-------------------------------------------------------------------------------------------
    ''' <summary>
    ''' 頂点座標を移動する
    ''' </summary>
    ''' <history>
    '''      2002.05.16     作成
    ''' </history>
    Public Overrides Sub MoveHandleOffset(ByRef editHandle As SdoShapeEditHandle, _
                                          ByVal offsetX As Double, ByVal offsetY As Double)
        ' The handle mapping and mode choice match DrawEditHandleMoving, but the edit is applied
        ' to Vertexes itself, so the preview and the committed edit follow the same rules.
        If editHandle.HandleType = SdoShapeEditHandleTypes.移動 Then
            Call MoveOffset(offsetX, offsetY)
            Return
        End If

        Dim vertexeIndex As Integer = 0
        Dim flgEndPoint As Boolean = False
        Select Case editHandle.HandleType
            Case SdoShapeEditHandleTypes.始点
                vertexeIndex = 0
                flgEndPoint = True
            Case SdoShapeEditHandleTypes.終点
                vertexeIndex = Vertexes.Count - 1
                flgEndPoint = True
            Case Else
                vertexeIndex = editHandle.VertexesPointIndex
        End Select

        Dim newPoint As SdoPoint = Vertexes.Item(vertexeIndex)
        newPoint.Offset(offsetX, offsetY)

        '終端で頂点移動の場合
        If OwnerCollection.Page.IsRAPolylineMoveEndpointsAddVertexesMode AndAlso flgEndPoint Then
            Call MoveVertexePointAddVertexes(Vertexes, vertexeIndex, newPoint)
        Else
            Call MoveVertexePoint(Vertexes, vertexeIndex, newPoint)
        End If

        ' FunctionPoints are cleared after every vertex edit, since the vertex count and positions
        ' may have changed.
        FunctionPoints.Clear()

    End Sub

    '/-------------------------------------------------------------------------------------------
    ''' <summary>
    ''' 頂点座標を移動する
    ''' </summary>
    ''' <history>
    '''      1999.09.03     作成
    ''' </history>
    Public Overrides Sub MoveVertexePoint(ByVal vertexeIndex As Integer, ByVal newPoint As SdoPoint)
        ' Runs the shared algorithm on this shape's own Vertexes.
        MoveVertexePoint(Vertexes, vertexeIndex, newPoint)
    End Sub

    '/-------------------------------------------------------------------------------------------
    ''' <summary>
    ''' 斜ポリラインの中間点を移動する
    ''' </summary>
    ''' <remarks>
    ''' 移動によって生じる「重複した点」、「一直線上にある」中間点を削除する
    ''' 直線図形から、直角ポリライン図形に変換される場合があるため、
    ''' Shapeプロパティが設定するかどうかを呼び出し元にて実装する必要がある。
    ''' </remarks>
    ''' <history>
    '''      1999.09.03     作成
    ''' </history>
    Public Overloads Shared Sub MoveVertexePoint(ByVal vertexes As SdoPointCollection, _
                                       ByVal vertexeIndex As Integer, ByVal newPoint As SdoPoint)

        ' Records whether the first and last segments were vertical (equal X) before the edit.
        ' Midpoint insertion reuses these flags so the end segments keep their orientation.
        ' Reading items 0, 1, Count-1 and Count-2 needs at least two vertices.
        Dim Tbehind As Boolean = vertexes.Item(0).IdenticalX(vertexes.Item(1).X)
        Dim TBhead As Boolean = vertexes.Item(vertexes.Count - 1).IdenticalX(vertexes.Item(vertexes.Count - 2).X)

        '移動対象だった点の保存
        Dim targetPoint As SdoPoint = vertexes.Item(vertexeIndex)
        '直前の点、直後の点を除く点（位置や型等、直交検査はしない）
        vertexes.Item(vertexeIndex) = newPoint
        '軸の伸長（直前の点）
        If vertexeIndex >= 2 Then

            ' The previous vertex is adjusted only when it shared the old position's X (it takes
            ' the new X) or else its Y (it takes the new Y), keeping that segment axis-aligned.
            ' Index 0 is never adjusted because this needs vertexeIndex >= 2.
            If vertexes.Item(vertexeIndex - 1).IdenticalX(targetPoint.X) Then
                vertexes.Item(vertexeIndex - 1).X = newPoint.X
            ElseIf vertexes.Item(vertexeIndex - 1).IdenticalY(targetPoint.Y) Then
                vertexes.Item(vertexeIndex - 1).Y = newPoint.Y
            End If


        End If
        '軸の伸長（直後の点）
        If vertexeIndex < vertexes.Count - 2 Then

            ' The next vertex is adjusted only while it is not the last one, so the end point
            ' stays put. Example: (0,0),(10,0),(10,10),(20,10), moving index 2 to (15,12). Index 1
            ' shares X=10 and becomes (15,0). Index 3 is last and stays (20,10), leaving a
            ' diagonal for the insertion loop.
            If vertexes.Item(vertexeIndex + 1).IdenticalX(targetPoint.X) Then
                vertexes.Item(vertexeIndex + 1).X = newPoint.X
            ElseIf vertexes.Item(vertexeIndex + 1).IdenticalY(targetPoint.Y) Then
                vertexes.Item(vertexeIndex + 1).Y = newPoint.Y
            End If

        End If

        '中間点の挿入
        Dim TInsert As Boolean
        ' Finds the first diagonal segment and replaces it with a two-point orthogonal step at its
        ' midpoint. The scan restarts after each insertion and stops when no diagonal remains.
        Do
            TInsert = False
            For i As Integer = 0 To vertexes.Count - 2
                Dim p1 As SdoPoint = vertexes.Item(i)
                Dim p2 As SdoPoint = vertexes.Item(i + 1)

                If p1.IdenticalX(p2.X) Or p1.IdenticalY(p2.Y) Then
                    Continue For
                End If

                Dim Middle As SdoPoint = SdoTools.GetMiddlePoint(p1, p2)
                Dim InsertTypeX As Boolean = False
                ' End segments reuse the recorded orientation. Interior segments at least as wide
                ' as tall get a vertical jog at the midpoint X. Continuing the example: the last
                ' segment was horizontal, so (17.5,12) and (17.5,10) are inserted between (15,12)
                ' and (20,10).
                If i = 0 Then
                    InsertTypeX = Tbehind
                ElseIf i + 1 = vertexes.Count - 1 Then
                    InsertTypeX = TBhead
                ElseIf Math.Abs(p1.X - p2.X) >= Math.Abs(p1.Y - p2.Y) Then
                    InsertTypeX = False
                Else
                    InsertTypeX = True
                End If
                If InsertTypeX Then
                    vertexes.Insert(i + 1, p1.X, Middle.Y)
                    vertexes.Insert(i + 2, p2.X, Middle.Y)
                Else
                    vertexes.Insert(i + 1, Middle.X, p1.Y)
                    vertexes.Insert(i + 2, Middle.X, p2.Y)
                End If
                TInsert = True
                Exit For
            Next i
        Loop While TInsert

        '重複した点の削除
        Dim comparePoint As SdoPoint = vertexes.Item(vertexes.Count - 1)
        For i As Integer = vertexes.Count - 2 To 1 Step -1
            If vertexes.Item(i).Identical(comparePoint) Then
                vertexes.Remove(i)
            Else
                comparePoint = vertexes.Item(i)
            End If
        Next

        ' A second vertex equal to the start point is dropped. The Count >= 3 guard keeps at least
        ' two points.
        If vertexes.Count >= 3 Then
            If vertexes.Item(0).Identical(vertexes.Item(1)) Then
                vertexes.Remove(1)
            End If
        End If

        '一直線上にある中間点の削除
        Dim TRemove As Boolean
        ' Removes any middle point whose neighbours share its X or its Y, since it adds no corner.
        ' For example, (5,0) is removed between (0,0) and (9,0). The scan restarts after each
        ' removal because indices shift.
        Do
            TRemove = False
            For i As Integer = 1 To vertexes.Count - 2
                Dim prev As SdoPoint = vertexes.Item(i - 1)
                Dim curr As SdoPoint = vertexes.Item(i)
                Dim subs As SdoPoint = vertexes.Item(i + 1)

                '同じ軸に乗っている場合
                If (curr.IdenticalX(prev.X) AndAlso curr.IdenticalX(subs.X)) OrElse _
                   (curr.IdenticalY(prev.Y) AndAlso curr.IdenticalY(subs.Y)) Then
                    vertexes.Remove(i)
                    TRemove = True
                    Exit For
                End If
            Next
        Loop While TRemove

    End Sub

    '/-------------------------------------------------------------------------------------------
    ''' <summary>
    ''' 斜ポリラインの終点の中間点を移動した時に挿入する
    ''' </summary>
    ''' <history>
    '''      2007.02.20     作成
    ''' </history>
    Public Shared Sub MoveVertexePointAddVertexes(ByVal vertexes As SdoPointCollection, _
                                                  ByVal vertexeIndex As Integer, ByVal newPoint As SdoPoint)
        ' Callers pass only endpoint indices here. The two indices then span the start segment or
        ' the end segment.
        Dim p1Index As Integer = 0
        Dim p2Index As Integer = 0
        If vertexeIndex = 0 Then
            '始点に対して直後の頂点との関係
            p1Index = vertexeIndex
            p2Index = vertexeIndex + 1
        ElseIf vertexeIndex = vertexes.Count - 1 Then
            '終点に対して直前の頂点との関係
            p1Index = vertexeIndex - 1
            p2Index = vertexeIndex
        End If

        ' End-segment angles strictly inside 45–135 or 225–315 degrees count as vertical.
        ' Everything else, including exactly 45, counts as horizontal.
        Dim degrees As Double = SdoMath.RepairDegrees(SdoMath.Degrees(SdoTools.GetLineAngle(vertexes.Item(p1Index), vertexes.Item(p2Index))))
        If 45 < degrees AndAlso degrees < 135 OrElse 225 < degrees AndAlso degrees < 315 Then
            '垂直
            vertexes.Item(vertexeIndex).Y = newPoint.Y
        Else
            '水平
            vertexes.Item(vertexeIndex).X = newPoint.X
        End If
        ' The old endpoint first slides along its own segment's axis, then the dragged point is
        ' added beyond it, so the new segment is orthogonal to the old one. Example: end segment
        ' (10,0)-(10,10) is vertical. Dragging the end to (20,15) makes the old end (10,15), then
        ' (20,15) is appended.
        If vertexeIndex = 0 Then
            vertexes.Insert(0, newPoint)
        ElseIf vertexeIndex = vertexes.Count - 1 Then
            vertexes.Add(newPoint)
        End If

        '以下、MoveVertexePointと同じ
        '重複した点の削除
        Dim comparePoint As SdoPoint = vertexes.Item(vertexes.Count - 1)
        For i As Integer = vertexes.Count - 2 To 1 Step -1
            If vertexes.Item(i).Identical(comparePoint) Then
                vertexes.Remove(i)
            Else
                comparePoint = vertexes.Item(i)
            End If
        Next

        If vertexes.Count >= 3 Then
            If vertexes.Item(0).Identical(vertexes.Item(1)) Then
                vertexes.Remove(1)
            End If
        End If

        '一直線上にある中間点の削除
        Dim TRemove As Boolean
        ' No midpoint insertion happens in this method, so an extended end with three collinear
        ' points, such as (10,0),(10,15),(10,20), has its middle point removed here.
        Do
            TRemove = False
            For i As Integer = 1 To vertexes.Count - 2
                Dim prev As SdoPoint = vertexes.Item(i - 1)
                Dim curr As SdoPoint = vertexes.Item(i)
                Dim subs As SdoPoint = vertexes.Item(i + 1)

                '同じ軸に乗っている場合
                If (curr.IdenticalX(prev.X) AndAlso curr.IdenticalX(subs.X)) OrElse _
                   (curr.IdenticalY(prev.Y) AndAlso curr.IdenticalY(subs.Y)) Then
                    vertexes.Remove(i)
                    TRemove = True
                    Exit For
                End If
            Next
        Loop While TRemove
    End Sub

    ''' <summary>
    ''' Declared Friend, so only code in the same assembly can use it.
    ''' </summary>
    Friend Enum DrawModes
        None = 0
        XType = 1
        YType = 2
    End Enum
End Class
