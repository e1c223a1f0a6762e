' Routes tubing for a two-way layout by connecting vertices from the first outdoor unit to the
' indoor units arranged in rows. The main line runs from the outdoor unit to just above the
' indoor-unit area and ends at the leftmost unit of the first row. Each indoor unit then gets a
' short stub, and stubs in the same row are chained left to right. The last unit of each row
' routes around to the next row, except the rightmost unit of the last row, which ends the run.
Imports Belnedex.DrawingObjects

Partial Public Class AutoTubing

    Private Sub BasicAutoTubing_2Way_OLD()

        ' Only the first outdoor unit is used as the source, even when several exist.
        Dim firstOu As SdoShape = _ts.OutdoorUnits.First.Shape

        Dim startIuShape As SdoShape = Nothing
        Dim endIuShape As SdoShape = Nothing
        ' A unit belongs to the first or last row when its block rectangle shares the indoor
        ' range's top or bottom edge. The start unit is the leftmost unit of the first row, and
        ' the end unit is the rightmost unit of the last row.
        For Each iu As IndoorUnit In _ts.IndoorUnits.GetIndoorUnits
            Dim iuRect = GlobalModule.GetBlockRect(iu.Shape.Pin)
            If iuRect.Top = _iuRangeRect.Top Then 'First Row
                If startIuShape Is Nothing Then
                    startIuShape = iu.Shape
                ElseIf iu.Shape.Pin.X < startIuShape.Pin.X Then
                    startIuShape = iu.Shape
                End If
            End If
            If iuRect.Bottom = _iuRangeRect.Bottom Then 'Last Row
                If endIuShape Is Nothing Then
                    endIuShape = iu.Shape
                ElseIf iu.Shape.Pin.X > endIuShape.Pin.X Then
                    endIuShape = iu.Shape
                End If
            End If
        Next

        ' Without both anchor units, no tubing is drawn.
        If Not startIuShape Is Nothing AndAlso Not endIuShape Is Nothing Then
            Dim isOuBottom As Boolean = (firstOu.Pin.Y < startIuShape.Pin.Y)

            ' The line first drops from the outdoor pin to _branchWidth past the bottom of the
            ' outdoor range.
            Dim branchStartPoint1 As New SdoPoint(firstOu.Pin.X, _ouRangeRect.Bottom + _branchWidth)
            ConnectVertices(firstOu.Pin, branchStartPoint1)
            Dim branchStartPoint2 As New SdoPoint()
            ' When the outdoor range lies left of the indoor range and reaches its top, the
            ' sideways jog is skipped and the two points coincide.
            If _ouRangeRect.Right <= _iuRangeRect.Left AndAlso _ouRangeRect.Bottom >= _iuRangeRect.Top Then
                branchStartPoint2 = branchStartPoint1
            Else
                branchStartPoint2.Y = branchStartPoint1.Y
                If _ouRangeRect.Top >= _iuRangeRect.Top Then
                    branchStartPoint2.X = GlobalModule.GetBlockRect(startIuShape.Pin).Left
                Else
                    ' The X is clamped at 0 so the line never leaves the canvas on the left.
                    branchStartPoint2.X = Math.Max(_iuRangeRect.Left - _returnOffset6, 0)
                End If
                ConnectVertices(branchStartPoint1, branchStartPoint2)
            End If

            ' The main line ends _returnOffset3 above the indoor range and then runs across to the
            ' start unit's pin.
            Dim branchStartIuPoint As New SdoPoint(branchStartPoint2.X, _iuRangeRect.Top - _returnOffset3)
            ConnectVertices(branchStartPoint2, branchStartIuPoint)
            ConnectVertices(branchStartIuPoint, New SdoPoint(startIuShape.Pin.X, branchStartIuPoint.Y))

            For Each iu As IndoorUnit In _ts.IndoorUnits.GetIndoorUnits()
                Dim iuRect = GlobalModule.GetBlockRect(iu.Shape.Pin)
                ' Every unit gets the same stub up to _returnOffset3 above its block, but the end
                ' unit stops there.
                If iu.Shape.Equals(endIuShape) Then  'EndIu
                    ConnectVertices(iu.Shape.Pin, New SdoPoint(iu.Shape.Pin.X, iuRect.Top - _returnOffset3))
                Else
                    ConnectVertices(iu.Shape.Pin, New SdoPoint(iu.Shape.Pin.X, iuRect.Top - _returnOffset3))

                    Dim returnPin1 As New SdoPoint(iu.Shape.Pin.X, iuRect.Top - _returnOffset3)
                    Dim returnTargetX As Double = 0
                    ' This loop finds the nearest unit to the right in the same row, with 0
                    ' meaning none was found. A unit whose pin X is exactly 0 could not be picked
                    ' as a target.
                    For Each iu2 As IndoorUnit In _ts.IndoorUnits.GetIndoorUnits()
                        If iu2.Shape.Pin.Y = iu.Shape.Pin.Y Then
                            If iu2.Shape.Pin.X > iu.Shape.Pin.X Then
                                If returnTargetX = 0 OrElse iu2.Shape.Pin.X < returnTargetX Then
                                    returnTargetX = iu2.Shape.Pin.X
                                End If
                            End If
                        End If
                    Next
                    If returnTargetX = 0 Then
                        returnTargetX = 0
                        returnTargetX = GlobalModule.GetBlockRect(iu.Shape.Pin).Right
                        ' When the outdoor range sits beside this unit, the return clears the
                        ' outdoor range's right edge instead of the unit's.
                        If _ouRangeRect.Left >= returnTargetX AndAlso _ouRangeRect.Bottom <= GlobalModule.GetBlockRect(iu.Shape.Pin).Bottom Then
                            returnTargetX = _ouRangeRect.Right
                        End If
                        ' The return X is kept _returnOffset3 inside the canvas width, which
                        ' assumes 200 units per canvas block.
                        returnTargetX = Math.Min(returnTargetX + _returnOffset10, 200 * _ts.CanvasBlockCount_X - _returnOffset3)
                        ConnectVertices(returnPin1, New SdoPoint(returnTargetX, iuRect.Top - _returnOffset3))
                        Dim rurnPin2 As New SdoPoint(returnTargetX, 0)
                        Dim returnTargetY As Double = 0
                        ' This finds the nearest row with a smaller pin Y. If none exists, the
                        ' return drops 220 beyond the indoor range bottom.
                        For Each iu2 As IndoorUnit In _ts.IndoorUnits.GetIndoorUnits()
                            If iu2.Shape.Pin.Y < iu.Shape.Pin.Y Then
                                If returnTargetY = 0 OrElse iu2.Shape.Pin.Y > returnTargetY Then
                                    returnTargetY = iu2.Shape.Pin.Y
                                End If
                            End If
                        Next
                        If returnTargetY = 0 Then
                            rurnPin2.Y = _iuRangeRect.Bottom + 200 + 20
                        Else
                            ' Suppose the next row's pin Y is 500. Then rurnPin2.Y is 520 plus
                            ' _returnOffset10, and returnTargetY2 subtracts the same amounts to
                            ' recover 500.
                            rurnPin2.Y = returnTargetY + _returnOffset10 + 20
                        End If
                        ConnectVertices(New SdoPoint(returnTargetX, iuRect.Top - _returnOffset3), rurnPin2)

                        Dim rurnPin3 As New SdoPoint(0, rurnPin2.Y)
                        Dim returnTargetX2 As Single = _iuRangeRect.Right
                        Dim returnTargetY2 As Single = rurnPin2.Y - _returnOffset10 - 20
                        Dim returnTargetX3 As Single = 0
                        ' Starting at the range's right edge and keeping every X that is no
                        ' greater than the current one leaves the leftmost unit of that row, along
                        ' with its block's left edge.
                        For Each iu2 As IndoorUnit In _ts.IndoorUnits
                            If iu2.Shape.Pin.Y = returnTargetY2 AndAlso iu2.Shape.Pin.X <= returnTargetX2 Then
                                returnTargetX2 = iu2.Shape.Pin.X
                                returnTargetX3 = GlobalModule.GetBlockRect(iu2.Shape.Pin).Left
                            End If
                        Next

                        ' If no unit matched, returnTargetX3 stays 0 and the X clamps to 0.
                        If isOuBottom AndAlso returnTargetX3 = _iuRangeRect.Left Then
                            rurnPin3.X = Math.Max(returnTargetX3 - _returnOffset5, _returnOffset3)
                        Else
                            rurnPin3.X = Math.Max(returnTargetX3 - _returnOffset6, 0)
                        End If

                        ' A zero-length segment is skipped.
                        If rurnPin2.X <> rurnPin3.X Then
                            ConnectVertices(rurnPin2, rurnPin3)
                        End If

                        ' This vertical turns back toward the next row by 20 plus _returnOffset3.
                        ConnectVertices(rurnPin3, New SdoPoint(rurnPin3.X, rurnPin3.Y - 20 - _returnOffset3))
                        Dim lastBranchStartX As Single = rurnPin3.X
                        Dim lastBranchEndX As Single = 0
                        Dim lastBranchY As Single = rurnPin3.Y - _returnOffset5
                        ' The value -300 marks that no unit was found. The search picks the
                        ' leftmost unit whose block top sits 20 from rurnPin3.Y.
                        Dim lastBranchTargetX As Double = -300
                        For Each iu2 As IndoorUnit In _ts.IndoorUnits.GetIndoorUnits()
                            If GlobalModule.GetBlockRect(iu2.Shape.Pin).Top = rurnPin3.Y - 20 Then
                                If lastBranchTargetX = -300 Then
                                    lastBranchTargetX = iu2.Shape.Pin.X
                                ElseIf iu2.Shape.Pin.X < lastBranchTargetX Then
                                    lastBranchTargetX = iu2.Shape.Pin.X
                                End If
                            End If
                        Next
                        ' The horizontal branch at _returnOffset5 from the turn reaches that
                        ' unit's pin, linking the new row's chain to the return line.
                        If lastBranchTargetX <> -300 Then
                            lastBranchEndX = lastBranchTargetX
                            If lastBranchStartX <> lastBranchEndX Then
                                ConnectVertices(New SdoPoint(lastBranchStartX, lastBranchY), New SdoPoint(lastBranchEndX, lastBranchY))
                            End If
                        End If
                    Else
                        ' A unit with a right-hand neighbour joins the neighbour's pin X at stub
                        ' height.
                        ConnectVertices(returnPin1, New SdoPoint(returnTargetX, iuRect.Top - _returnOffset3))
                    End If
                End If
            Next

        End If
    End Sub

End Class
