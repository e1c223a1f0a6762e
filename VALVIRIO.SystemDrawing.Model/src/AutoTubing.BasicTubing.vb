' Lays out one serpentine tubing route from the outdoor unit shape through every indoor unit
' shape, passing each straight segment to ConnectVertices. One pass over the indoor shapes finds
' the leftmost and rightmost units on the top and bottom rows of _iuRangeRect and collects the
' distinct row Y values. Those values are sorted descending, so index 0 is the top row, because
' higher rows have larger Y here. The position key from CheckTubingPattern, adjusted here for edge
' and enclosed layouts, decides how the route leaves the outdoor unit and enters the top row. Each
' unit then gets a riser to its block top and a run to its neighbour in the row's direction, which
' alternates row by row; at a row end the run turns down into the next lower row.
Option Explicit On

Imports Belnedex.CadDrawing
Imports Belnedex.DrawingObjects
Imports Belnedex.Win.Drawing
Imports VALVIRIO.SystemDrawing.Model.GlobalModule
Imports VALVIRIO.SystemDrawing.Model.VariableModule


Partial Public Class AutoTubing
    ''' <summary>
    ''' 基本配管
    ''' </summary>
    Private Sub BasicAutoTubing(ouShape As SdoImageShape, iuShapes As List(Of SdoImageShape))
        ' Leftmost (smallest X) and rightmost ("Reverse") units whose block top matches the indoor
        ' range top; this pair decides where the route enters the first row.
        Dim uTopIndoorUnit As SdoShape = Nothing
        Dim uTopIndoorUnitReverse As SdoShape = Nothing

        ' The same pair for units whose block bottom matches the range bottom; one of them becomes
        ' the final unit, which gets only a riser.
        Dim uBottomIndoorUnit As SdoShape = Nothing
        Dim uBottomIndoorUnitReverse As SdoShape = Nothing
        Dim uDrainAddressShape As SdoShape = Nothing

        ' uVerticesArr1 receives the row Y values at even indexes of the descending list, marking
        ' the rows that run in the same direction as the top row.
        Dim uVerticesArr1 As ArrayList = New ArrayList()
        Dim uVerticesArr2 As ArrayList = New ArrayList()

        '内機の座標値Yのリストを作成（ソートするため追加）
        Dim uShapeYList As ArrayList = New ArrayList()

        Dim uIsOverlap As Boolean, uIsTubingOut As Boolean
        Dim uOuPos As OutdoorUnitPositionKeys
        For Each uShape As SdoImageShape In iuShapes
            ' Contains keeps one entry per row height, so three units at Y 400 add a single 400.
            If ((Not uShapeYList.Contains(uShape.Pin.Y))) Then
                uShapeYList.Add(uShape.Pin.Y)
            End If
            ' A unit counts as top or bottom row when its block's edge coincides with the range
            ' edge, not when its pin Y does.
            Dim uRc As SdoRectangle = GetBlockRect(uShape.Pin)
            If (uRc.Top = _iuRangeRect.Top) Then
                '最小
                If (uTopIndoorUnit Is Nothing) Then
                    uTopIndoorUnit = uShape
                Else
                    If (CDbl(uShape.Pin.X) < CDbl(uTopIndoorUnit.Pin.X)) Then
                        uTopIndoorUnit = uShape
                    End If
                End If
                '最大
                If (uTopIndoorUnitReverse Is Nothing) Then
                    uTopIndoorUnitReverse = uShape
                Else
                    If (CDbl(uShape.Pin.X) > CDbl(uTopIndoorUnitReverse.Pin.X)) Then
                        uTopIndoorUnitReverse = uShape
                    End If
                End If
            End If
            If (uRc.Bottom = _iuRangeRect.Bottom) Then
                '最大
                If (uBottomIndoorUnitReverse Is Nothing) Then
                    uBottomIndoorUnitReverse = uShape
                Else
                    If (CDbl(uShape.Pin.X) > CDbl(uBottomIndoorUnitReverse.Pin.X)) Then
                        uBottomIndoorUnitReverse = uShape
                    End If
                End If
                '最小
                If (uBottomIndoorUnit Is Nothing) Then
                    uBottomIndoorUnit = uShape
                Else
                    If (CDbl(uShape.Pin.X) < CDbl(uBottomIndoorUnit.Pin.X)) Then
                        uBottomIndoorUnit = uShape
                    End If
                End If
            End If
        Next
        'Y座標を昇順でソート
        uShapeYList.Sort()
        '昇順を降順に
        uShapeYList.Reverse()
        uIsOverlap = False
        uIsTubingOut = True
        ' uIsOverlap and uIsTubingOut go into CheckTubingPattern as False and True and are read
        ' after the call; uIsTubingOut True means the top row runs left to right.
        uOuPos = CheckTubingPattern(uIsTubingOut, uIsOverlap, False)
        ' With the outdoor unit above and keyed as inside the left or right part, an exact X match
        ' with the outermost top unit becomes the edge key, so uVertex1 stays at uOu with no
        ' sideways leg.
        If (uOuPos = OutdoorUnitPositionKeys.上外左内 AndAlso CDbl(uTopIndoorUnit.Pin.X) = CDbl(ouShape.Pin.X)) Then
            uOuPos = OutdoorUnitPositionKeys.上外左端
        ElseIf (uOuPos = OutdoorUnitPositionKeys.上外右内 AndAlso CDbl(uTopIndoorUnitReverse.Pin.X) = CDbl(ouShape.Pin.X)) Then
            uOuPos = OutdoorUnitPositionKeys.上外右端
        End If
        ' The outdoor range lies wholly inside the indoor range: within its left and right sides
        ' and strictly between its top and bottom.
        If _ouRangeRect.Left >= _iuRangeRect.Left AndAlso _ouRangeRect.Right <= _iuRangeRect.Right AndAlso _ouRangeRect.Bottom > _iuRangeRect.Bottom AndAlso _ouRangeRect.Top < _iuRangeRect.Top Then
            ' j counts the rows whose Y is greater than the outdoor pin Y.
            Dim j As Integer = 0
            While (uShapeYList(j) > ouShape.Pin.Y)
                j += 1
            End While
            '[Issue817]上外囲みで内機の高さ異なるとき
            If ((uShapeYList.Count > 2) AndAlso (((j Mod 2 = 0) Xor uShapeYList.Contains(ouShape.Pin.Y)))) Then
                uOuPos = OutdoorUnitPositionKeys.特殊囲み
                uIsTubingOut = False
            End If
        End If
        Dim uLastShape As SdoShape
        ' The final unit is at the end of the bottom row in that row's direction: uIsTubingOut
        ' True with three rows gives True Xor False, picking the rightmost bottom unit, since rows
        ' 0 and 2 both run rightward; four rows pick the leftmost.
        If ((uIsTubingOut Xor (((uShapeYList.Count Mod 2) = 0)))) Then
            uLastShape = uBottomIndoorUnitReverse
        Else
            uLastShape = uBottomIndoorUnit
        End If
        For i As Integer = 0 To uShapeYList.Count - 1
            If (i Mod 2 = 0) Then
                uVerticesArr1.Add(uShapeYList.Item(i))
            End If
        Next
        ' The route starts with a vertical drop from the outdoor pin to the outdoor range bottom
        ' plus _returnOffset3.
        Dim uOu As SdoPoint = New SdoPoint(ouShape.Pin.X, _ouRangeRect.Bottom + _returnOffset3)
        ConnectVertices(ouShape.Pin, uOu)
        Dim uVertex1 As SdoPoint = Nothing
        ' From there the horizontal leg goes nowhere for the outside-above and edge keys, to
        ' beside the leftmost or rightmost top unit for the top inner and top-edge keys, and past
        ' the right or left side of the indoor range for the others, clamped to 0 and
        ' CanvasBlockCount_X * 200.
        Select Case uOuPos
            Case OutdoorUnitPositionKeys.none, OutdoorUnitPositionKeys.上外左外, OutdoorUnitPositionKeys.上外左端, OutdoorUnitPositionKeys.上外右端, OutdoorUnitPositionKeys.上外右外
                uVertex1 = uOu
            Case OutdoorUnitPositionKeys.上外左内, OutdoorUnitPositionKeys.上端左外, OutdoorUnitPositionKeys.上端左端, OutdoorUnitPositionKeys.上端左内
                uVertex1 = New SdoPoint(uTopIndoorUnit.Pin.X - _returnOffset10, uOu.Y)
            Case OutdoorUnitPositionKeys.上外右内, OutdoorUnitPositionKeys.上端右内, OutdoorUnitPositionKeys.上端右端, OutdoorUnitPositionKeys.上端右外
                uVertex1 = New SdoPoint(uTopIndoorUnitReverse.Pin.X + _returnOffset10, uOu.Y)
            Case OutdoorUnitPositionKeys.内側右内, OutdoorUnitPositionKeys.内側右端, OutdoorUnitPositionKeys.内側右外, OutdoorUnitPositionKeys.下端右内, OutdoorUnitPositionKeys.下端右端, _
            OutdoorUnitPositionKeys.下端右外, OutdoorUnitPositionKeys.下外右内, OutdoorUnitPositionKeys.下外右端, OutdoorUnitPositionKeys.下外右外
                uVertex1 = New SdoPoint(Math.Min(_iuRangeRect.Right + _returnOffset10, CDbl((_ts.CanvasBlockCount_X * 200)) _
                                    ), uOu.Y)
            Case Else
                uVertex1 = New SdoPoint(Math.Max(_iuRangeRect.Left - _returnOffset6, 0), uOu.Y)
        End Select
        ConnectVertices(uOu, uVertex1)
        ' A vertical leg then reaches the top edge of the indoor range.
        Dim uVertex2 As SdoPoint = New SdoPoint(uVertex1.X, _iuRangeRect.Top)
        ' For the special enclosure the leg stops _returnOffset10 past the range top, capped at
        ' the canvas height, so the detour can pass above the top row; otherwise a range top on
        ' the canvas edge is pulled in by 20.
        If (uOuPos = OutdoorUnitPositionKeys.特殊囲み) Then
            uVertex2.Y += _returnOffset10
            uVertex2.Y = Math.Min(uVertex2.Y, CDbl((_ts.CanvasBlockCount_Y * 200)))
        ElseIf (_iuRangeRect.Top = CDbl((_ts.CanvasBlockCount_Y * 200))) Then
            uVertex2.Y -= 20 '上端に配線できるように対応？？？
        End If
        ConnectVertices(uVertex1, uVertex2)
        ' The detour crosses to just right of the rightmost top unit and comes back to the range
        ' top, so the route enters the top row from its right end, matching uIsTubingOut False.
        If (uOuPos = OutdoorUnitPositionKeys.特殊囲み) Then
            Dim uVertex2_1 As SdoPoint = New SdoPoint(uTopIndoorUnitReverse.Pin.X + _returnOffset10, uVertex2.Y)
            ConnectVertices(uVertex2, uVertex2_1)

            Dim uVertex2_2 As SdoPoint = New SdoPoint(uVertex2_1.X, _iuRangeRect.Top)
            '上に配置する時８０～はないので座標取得不要か、暫定コード？
            If (uVertex2_2.Y = CDbl((_ts.CanvasBlockCount_Y * 200))) Then
                uVertex2_2.Y -= 20
            End If
            ConnectVertices(uVertex2_1, uVertex2_2)
            uVertex2 = uVertex2_2
        End If

        ' The lead-in ends at the top row's first unit: the leftmost when rows start left to
        ' right, otherwise the rightmost.
        Dim uVertex3 As SdoPoint = New SdoPoint(CDbl(IIf(uIsTubingOut, uTopIndoorUnit.Pin.X, uTopIndoorUnitReverse.Pin.X)), uVertex2.Y)
        ConnectVertices(uVertex2, uVertex3)


        ' Segments are emitted per unit in list order, not row order; each unit's own position
        ' decides its riser and onward run.
        For Each uShape As SdoImageShape In iuShapes
            ' uYH is the top of the 200-unit block holding the pin: Y 350 gives 1 * 200 + 200 =
            ' 400; with a canvas height of 1000, a pin at 850 reaches 1000 and is pulled in to
            ' 980.
            Dim uYH As Double = ((CLng(uShape.Pin.Y) \ 200L) * 200L + 200L)
            If (uYH >= CDbl((_ts.CanvasBlockCount_Y * 200))) Then
                uYH -= 20
            End If

            ' The final unit gets only its riser, ending the route.
            If (uShape.Equals(uLastShape)) Then
                ConnectVertices(uShape.Pin, New SdoPoint(uShape.Pin.X, uYH))
            ElseIf Not ((uVerticesArr1.Contains(uShape.Pin.Y)) Xor uIsTubingOut) Then
                ConnectVertices(uShape.Pin, New SdoPoint(uShape.Pin.X, uYH))

                ' Nearest unit to the right in the same row: the smallest X greater than this
                ' pin's X, with Double.MinValue meaning none.
                Dim uNextPointX As Double = Double.MinValue
                For Each uShapeInside As SdoImageShape In iuShapes
                    If (CDbl(uShapeInside.Pin.Y) = CDbl(uShape.Pin.Y)) Then
                        If (CDbl(uShapeInside.Pin.X) > CDbl(uShape.Pin.X)) Then
                            If (uNextPointX = Double.MinValue) Then
                                uNextPointX = uShapeInside.Pin.X
                            Else
                                If (CDbl(uShapeInside.Pin.X) < uNextPointX) Then
                                    uNextPointX = uShapeInside.Pin.X
                                End If
                            End If
                        End If
                    End If
                Next
                ' No unit to the right means this is the row's end, so the line turns down into
                ' the next lower row.
                If (uNextPointX = Double.MinValue) Then
                    '次の座標が存在しない場合[Issue810]
                    Dim xPoint As Double = GetBlockRect(uShape.Pin).Right

                    ' uTmpY becomes the highest Y below this row, the next row down; it stays
                    ' Double.MinValue when no row is lower.
                    Dim uTmpY As Double = Double.MinValue
                    For Each uShapeInside As SdoImageShape In iuShapes
                        If (CDbl(uShapeInside.Pin.Y) < CDbl(uShape.Pin.Y)) Then
                            If (uTmpY = Double.MinValue) Then
                                uTmpY = uShapeInside.Pin.Y
                            Else
                                If (CDbl(uShapeInside.Pin.Y) > uTmpY) Then
                                    uTmpY = uShapeInside.Pin.Y
                                End If
                            End If
                        End If
                    Next

                    ' uTmpX is _returnOffset10 right of the rightmost unit on that next row.
                    Dim uTmpX As Double = Double.MinValue '[Issue810]最大の座標
                    For Each uShapeInside As SdoImageShape In iuShapes
                        If (CDbl(uShapeInside.Pin.Y) = uTmpY) Then
                            If (uTmpX = Double.MinValue) Then
                                uTmpX = uShapeInside.Pin.X + _returnOffset10
                            Else
                                If (CDbl(uShapeInside.Pin.X) + _returnOffset10 > uTmpX) Then
                                    uTmpX = uShapeInside.Pin.X + _returnOffset10
                                End If
                            End If
                        End If
                    Next
                    ' The larger value keeps the down leg clear of both this block and the next
                    ' row.
                    xPoint = Math.Max(uTmpX, xPoint) 'ブロック右の座標より前なら戻さない

                    ' With overlap flagged, the down leg also clears the outdoor pin by
                    ' _returnOffset10.
                    If (uIsOverlap) Then
                        xPoint = Math.Max(CDbl((ouShape.Pin.X + _returnOffset10)), xPoint)
                    End If

                    ' Top-side, left-side and special-enclosure keys add _returnOffset10; the
                    ' remaining right-side and none keys add _returnOffset9.
                    Select Case uOuPos
                        Case OutdoorUnitPositionKeys.上外左外, OutdoorUnitPositionKeys.上外左端, OutdoorUnitPositionKeys.上外左内, OutdoorUnitPositionKeys.上外右内, OutdoorUnitPositionKeys.上外右端, OutdoorUnitPositionKeys.上外右外, _
                            OutdoorUnitPositionKeys.上端左外, OutdoorUnitPositionKeys.上端左端, OutdoorUnitPositionKeys.上端左内, OutdoorUnitPositionKeys.上端右内, OutdoorUnitPositionKeys.上端右端, OutdoorUnitPositionKeys.上端右外, _
                            OutdoorUnitPositionKeys.内側左外, OutdoorUnitPositionKeys.内側左端, OutdoorUnitPositionKeys.内側左内, OutdoorUnitPositionKeys.下端左外, OutdoorUnitPositionKeys.下端左端, _
                            OutdoorUnitPositionKeys.下端左内, OutdoorUnitPositionKeys.下外左外, OutdoorUnitPositionKeys.下外左端, OutdoorUnitPositionKeys.下外左内, OutdoorUnitPositionKeys.特殊囲み
                            xPoint += _returnOffset10
                        Case Else
                            xPoint += _returnOffset9
                    End Select
                    ' The result is capped _returnOffset3 inside the canvas right limit.
                    xPoint = Math.Min(xPoint, _ts.CanvasBlockCount_X * 200 - _returnOffset3) '[Issue825]

                    ConnectVertices(New SdoPoint(uShape.Pin.X, uYH), New SdoPoint(xPoint, uYH))

                    ' The down leg ends _returnOffset10 above the next row's pin height, or 200
                    ' past the range bottom when no lower row exists.
                    If (uTmpY = Double.MinValue) Then
                        uTmpY = _iuRangeRect.Bottom + 200
                    Else
                        uTmpY += _returnOffset10
                    End If
                    ConnectVertices(New SdoPoint(xPoint, uYH), New SdoPoint(xPoint, uTmpY))
                    ' xMaxX is the rightmost pin on the row at uTmpY - _returnOffset10, where that
                    ' row starts since it runs right to left; it stays 0 when no pin sits at that
                    ' height.
                    Dim xMaxX As Double = 0
                    For Each uShapeInside As SdoImageShape In iuShapes
                        If (CDbl(uShapeInside.Pin.Y) = uTmpY - _returnOffset10) Then
                            If (CDbl(uShapeInside.Pin.X) > xMaxX) Then
                                xMaxX = uShapeInside.Pin.X
                            End If
                        End If
                    Next

                    ConnectVertices(New SdoPoint(xPoint, uTmpY), New SdoPoint(xMaxX, uTmpY))
                Else
                    ' Otherwise a straight run at block-top height reaches the neighbour's X.
                    ConnectVertices(New SdoPoint(uShape.Pin.X, uYH), New SdoPoint(uNextPointX, uYH))
                End If
            Else
                '配管方向が逆になる場合[Issue806]
                ConnectVertices(uShape.Pin, New SdoPoint(uShape.Pin.X, uYH))

                ' Mirror of the branch above for right-to-left rows: the nearest unit to the left
                ' is the largest X below this pin's X, with Double.MaxValue meaning none.
                Dim uNextPointX As Double = Double.MaxValue '最小の座標
                For Each uShapeInside As SdoImageShape In iuShapes
                    If (CDbl(uShapeInside.Pin.Y) = CDbl(uShape.Pin.Y)) Then
                        If (CDbl(uShapeInside.Pin.X) < CDbl(uShape.Pin.X)) Then
                            If (uNextPointX = Double.MaxValue) Then
                                uNextPointX = uShapeInside.Pin.X
                            Else
                                If (CDbl(uShapeInside.Pin.X) > uNextPointX) Then
                                    uNextPointX = uShapeInside.Pin.X
                                End If
                            End If
                        End If
                    End If
                Next
                If (uNextPointX = Double.MaxValue) Then
                    '次の座標が存在しない場合[Issue698]
                    Dim xPoint As Double = GetBlockRect(uShape.Pin).Left

                    Dim uTmpY As Double = Double.MinValue
                    ' _iuRangeRect.Right serves as the unset marker for the next row's leftmost X
                    ' less _returnOffset10.
                    Dim uTmpX As Double = _iuRangeRect.Right '最小の座標
                    For Each uShapeInside As SdoImageShape In iuShapes
                        If (CDbl(uShapeInside.Pin.Y) < CDbl(uShape.Pin.Y)) Then
                            If (uTmpY = Double.MinValue) Then
                                uTmpY = uShapeInside.Pin.Y
                            Else
                                If (CDbl(uShapeInside.Pin.Y) > uTmpY) Then
                                    uTmpY = uShapeInside.Pin.Y
                                End If
                            End If
                        End If
                    Next

                    For Each uShapeInside As SdoImageShape In iuShapes
                        If (CDbl(uShapeInside.Pin.Y) = uTmpY) Then
                            If (uTmpX = _iuRangeRect.Right) Then
                                uTmpX = uShapeInside.Pin.X - _returnOffset10
                            Else
                                If (CDbl(uShapeInside.Pin.X) - _returnOffset10 < uTmpX) Then
                                    uTmpX = uShapeInside.Pin.X - _returnOffset10
                                End If
                            End If
                        End If
                    Next
                    ' The smaller value keeps the down leg left of both this block and the next
                    ' row's leftmost unit.
                    xPoint = Math.Min(xPoint, uTmpX) '内機より左になる座標なら戻さない

                    If (uIsOverlap) Then
                        xPoint = Math.Min(CDbl((ouShape.Pin.X - _returnOffset10)), xPoint)
                    End If

                    ' Top-side and right-side keys subtract _returnOffset6, the remaining keys
                    ' _returnOffset5.
                    Select Case uOuPos
                        Case OutdoorUnitPositionKeys.上外左外, OutdoorUnitPositionKeys.上外左端, OutdoorUnitPositionKeys.上外左内, OutdoorUnitPositionKeys.上外右内, OutdoorUnitPositionKeys.上外右端, OutdoorUnitPositionKeys.上外右外, _
                            OutdoorUnitPositionKeys.上端左外, OutdoorUnitPositionKeys.上端左端, OutdoorUnitPositionKeys.上端左内, OutdoorUnitPositionKeys.上端右内, OutdoorUnitPositionKeys.上端右端, OutdoorUnitPositionKeys.上端右外, _
                            OutdoorUnitPositionKeys.内側右内, OutdoorUnitPositionKeys.内側右端, OutdoorUnitPositionKeys.内側右外, OutdoorUnitPositionKeys.下端右内, OutdoorUnitPositionKeys.下端右端, OutdoorUnitPositionKeys.下端右外, _
                            OutdoorUnitPositionKeys.下外右内, OutdoorUnitPositionKeys.下外右端, OutdoorUnitPositionKeys.下外右外
                            xPoint -= _returnOffset6

                        Case Else
                            xPoint -= _returnOffset5

                    End Select
                    ' The result is floored at _returnOffset3 from the canvas left edge.
                    xPoint = Math.Max(xPoint, _returnOffset3) '[Issue825]

                    ConnectVertices(New SdoPoint(uShape.Pin.X, uYH), New SdoPoint(xPoint, uYH))

                    ' As in the rightward branch, the down leg stops _returnOffset10 above the
                    ' next row or 200 past the range bottom.
                    If (uTmpY = Double.MinValue) Then
                        uTmpY = _iuRangeRect.Bottom + 200
                    Else
                        uTmpY += _returnOffset10
                    End If

                    ConnectVertices(New SdoPoint(xPoint, uYH), New SdoPoint(xPoint, uTmpY))
                    ' xMinX is the leftmost pin on the next row, where that row starts since it
                    ' runs left to right; it stays at the range's right edge when none is found.
                    Dim xMinX As Double = _iuRangeRect.Right
                    For Each uShapeInside As SdoImageShape In iuShapes
                        If (CDbl(uShapeInside.Pin.Y) = uTmpY - _returnOffset10) Then
                            If (CDbl(uShapeInside.Pin.X) < xMinX) Then
                                xMinX = uShapeInside.Pin.X
                            End If
                        End If
                    Next

                    ConnectVertices(New SdoPoint(xPoint, uTmpY), New SdoPoint(xMinX, uTmpY))


                Else
                    ' Otherwise a straight run at block-top height reaches the left neighbour.
                    ConnectVertices(New SdoPoint(uShape.Pin.X, uYH), New SdoPoint(uNextPointX, uYH))
                End If
            End If
        Next
    End Sub

End Class
