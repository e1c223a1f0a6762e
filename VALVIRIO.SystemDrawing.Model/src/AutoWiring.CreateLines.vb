' Routes the wiring polylines that join a chain of unit shapes on the canvas, one polyline for
' each consecutive pair in rootList. createLines hands the whole job to a type-specific routine
' for LC, RAC, IMS, large PAC and multi-floor layouts. Otherwise it asks createLineStart for the
' first leg (unless routing a ventilator) and routes the remaining legs itself. Each leg gets a
' U1U2 label through drawWiringU1U2Text and a mark appended to the shared lineMarks list through
' createLineMark. Coordinates are clamped to a canvas of CanvasBlockCount_X by CanvasBlockCount_Y
' blocks of 200 units.
Imports System.Drawing
Imports Belnedex.DrawingObjects

Partial Public Class AutoWiring

#Region "Declarations"

#End Region

#Region " Methods"
    ''' <summary>
    ''' Returns one point list per leg between rootList(i) and rootList(i+1), and fills lineMarks as
    ''' a side effect. Without the ventilator flag rootList must hold at least two shapes, because
    ''' createLineStart reads rootList(1); with it, at least one.
    ''' </summary>
    Private Function createLines(ByVal rootList As List(Of SdoShape), ByRef lineMarks As List(Of List(Of Point)), Optional ByVal isVentilator As Boolean = False) As List(Of List(Of Point))

        Dim lines As New List(Of List(Of Point))
        ' Emptied before the type checks, so the specialized routines also start from an empty
        ' list.
        u1u2TextShapeTempList.Clear()

        If _ts.IsLC OrElse _ts.IsRAC Then

            lines = CreateLinesForLC(rootList, lineMarks, isVentilator)
            Return lines
        ElseIf _ts.IsIMS Then

            lines = createLinesForIMS(rootList, lineMarks)
            Return lines
        ElseIf _ts.isLargePAC Then

            lines = createLinesForPAC(rootList, lineMarks)
            Return lines
        ElseIf isIndividualFloors AndAlso _ts.Floors.Count >= 2 Then

            lines = createLinesForSeparateFloor(rootList, lineMarks, isVentilator)
            Return lines
        End If

        ' Each leg starts and ends at a pin shifted by (20, 30), the same point createLineStart
        ' ends on (its u1Point.X + 30 is Pin.X - 10 + 30).
        Dim spaceSize As Point = New Point(20, 30)
        Dim lineUnit As Integer = 30
        Dim isRight As Boolean = False

        Dim tempList As New List(Of SdoShape)
        Dim startPoint As Point = Nothing
        Dim midPoint As Point = Nothing
        Dim endPoint As Point = Nothing
        Dim temPoint As New Point(-1, -1)

        ' Index of the first shape the loop treats as a leg start; it becomes 1 once
        ' createLineStart has already drawn the leg from shape 0 to shape 1.
        Dim u0Index As Integer = 0

        If isVentilator Then
            isRight = True
        Else
            lines.Add(Me.createLineStart(rootList, spaceSize.X, isRight, lineMarks))
            tempList.Add(rootList(0))
            ' Offset pin of shape 0, used at the detour test below; it stays (-1, -1) for
            ' ventilators.
            temPoint = rootList(u0Index).Pin.ToPoint() + spaceSize
            u0Index += 1
        End If

        Dim rootPoint As Point = rootList(0).Pin.ToPoint
        Dim tmpY = rootPoint.Y

        For i As Integer = u0Index To rootList.Count - 2

            Dim tmpLine As New List(Of Point)

            startPoint = rootList(i).Pin.ToPoint + spaceSize
            midPoint = rootList(i + 1).Pin.ToPoint + spaceSize

            ' endPoint is moved step by step, and each intermediate position is appended to
            ' tmpLine as a corner.
            endPoint = startPoint

            If IsVRF Then
                tmpLine.Add(New Point(endPoint.X, rootList(i).Pin.ToPoint.Y))
            Else
                tmpLine.Add(endPoint)
            End If

            Dim diff As Point = startPoint - midPoint

            Dim temp As Integer = lineUnit
            If isRight Then
            Else
                temp *= -1
            End If
            ' First corner is a 30-unit diagonal step down the current direction: right when
            ' isRight, left otherwise.
            endPoint.X += temp
            endPoint.Y += lineUnit
            tmpLine.Add(endPoint)

            Dim lineMarkPoint? As Point = Nothing
            Dim isVerizonMark As Boolean = False
            ' The next shape sits on another row, so the leg jogs sideways, runs vertically to
            ' that row, then goes horizontally to the shape.
            If diff.Y <> 0 Then
                Dim isGoPass2Floor As Boolean = False
                Dim temX2 As Integer = endPoint.X

                Dim add As Integer = 90
                If diff.X < 0 AndAlso temp > 0 Then
                    ' 200 * (|diff.X| / 200) uses floating division, so this adds the whole
                    ' horizontal gap. Example: diff.X = -400 going right gives add = 90 + 400 =
                    ' 490.
                    add += 200 * (Math.Abs(diff.X) / 200)
                End If
                If diff.X > 0 AndAlso temp < 0 Then
                    add += 200 * (Math.Abs(diff.X) / 200)
                End If

                If diff.Y < 0 Then
                    isGoPass2Floor = True
                End If
                ' Going left, the offset is enlarged by 40 and negated. Example: diff.X = 400,
                ' temp = -30 gives 90 + 400 + 40 = 530, then -530.
                If temp < 0 Then
                    add += 40
                    add *= -1
                End If

                ' Only when diff.Y > 0 is the offset widened by 40 to the right, or nudged by 10
                ' depending on rootingType and whether the current shape is not above the first
                ' shape's row.
                If isGoPass2Floor = False Then
                    If add < 0 Then
                        If rootingType <> RootingTypes.Right Then
                            If tmpY <= rootList(i).Pin.ToPoint.Y Then
                                add += 10
                            End If
                        End If
                    ElseIf add > 0 Then
                        add += 40
                        If rootingType = RootingTypes.Right Then
                            If tmpY <= rootList(i).Pin.ToPoint.Y Then
                                add -= 10
                            End If
                        End If
                    End If
                End If

                ' When going right and the first shape's offset pin lies right of both ends and
                ' vertically between them, the jog is pushed 210 further to pass it.
                If isRight AndAlso temPoint.X > midPoint.X AndAlso temPoint.X > startPoint.X AndAlso temPoint.Y <= startPoint.Y AndAlso temPoint.Y > midPoint.Y Then
                    add += 210
                End If

                endPoint.X += add

                ' Keeps the vertical run inside the canvas width of CanvasBlockCount_X * 200.
                If endPoint.X < 0 Then
                    endPoint.X = 10
                    If rootingType <> RootingTypes.Right Then
                        If tmpY <= rootList(i).Pin.ToPoint.Y Then
                            endPoint.X += 30
                        End If
                    End If
                ElseIf endPoint.X >= _ts.CanvasBlockCount_X * 200 Then

                    endPoint.X = _ts.CanvasBlockCount_X * 200 - 20
                    If rootingType = RootingTypes.Right Then
                        If tmpY <= rootList(i).Pin.ToPoint.Y Then
                            endPoint.X -= 20
                        End If
                    End If

                End If

                tmpLine.Add(endPoint)

                ' The label sits 50 units beside the vertical run, on the side the leg is heading
                ' away from.
                add = -50
                If temp < 0 Then
                    add *= -1
                End If
                ' When the jog barely moved from the diagonal corner, the label is centred on the
                ' vertical run instead of at its top.
                If Math.Abs(endPoint.X - temX2) <= 10 Then
                    Dim temY As Double = endPoint.Y - (endPoint.Y - midPoint.Y) / 2
                    drawWiringU1U2Text(New Point(endPoint.X + add, temY), New Point(endPoint.X, temY))
                Else
                    drawWiringU1U2Text(New Point(endPoint.X + add, endPoint.Y), endPoint)
                End If
                lineMarkPoint = New Point(endPoint.X, endPoint.Y - (endPoint.Y - midPoint.Y) / 2)
                isVerizonMark = True

                ' endPoint.Y was start.Y + 30, so subtracting diff.Y leaves it at midPoint.Y + 30,
                ' level with the next shape's row.
                endPoint.Y -= diff.Y
                tmpLine.Add(endPoint)

                ' Direction alternates after each row change, except when the next shape has the
                ' larger Y.
                If Not isGoPass2Floor Then
                    isRight = Not isRight
                End If

            Else
                ' Same row: the next leg continues in the direction of travel to this shape.
                isRight = endPoint.X < midPoint.X

                drawWiringU1U2Text(endPoint, midPoint)

            End If

            ' For same-row legs the mark goes halfway along the final horizontal run.
            If lineMarkPoint.HasValue = False Then
                lineMarkPoint = New Point(endPoint.X - (endPoint.X - midPoint.X) / 2, endPoint.Y)
            End If

            endPoint.X = midPoint.X
            tmpLine.Add(endPoint)

            ' VRF legs end on the next shape's pin Y; otherwise the 30-unit drop is undone, ending
            ' at midPoint.
            If IsVRF Then
                endPoint.Y = rootList(i + 1).Pin.ToPoint.Y
            Else
                endPoint.Y -= lineUnit
            End If

            tmpLine.Add(endPoint)

            tempList.Add(rootList(i))
            lines.Add(tmpLine)

            If lineMarkPoint.HasValue Then
                Dim tmpType As LineMarkType = LineMarkType.Horizontal
                If isVerizonMark Then
                    tmpType = LineMarkType.Vertical
                End If
                createLineMark(lineMarkPoint.Value, lineMarks, tmpType)
            End If
        Next

        ' Cleanup passes run backwards so RemoveAt never shifts an index still to be visited. This
        ' first one drops a corner equal to the one after it; the first and last points are never
        ' removed.
        For Each line As List(Of Point) In lines
            For i As Integer = (line.Count - 2) To 1 Step -1
                If line(i).X = line(i + 1).X Then
                    If line(i).Y = line(i + 1).Y Then
                        line.RemoveAt(i)
                    End If
                End If
            Next
        Next
        ' Drops the middle point of three vertically aligned points whose Y strictly rises or
        ' strictly falls. Example: (100,50), (100,80), (100,120) becomes (100,50), (100,120).
        ' Continue For skips the second test because index i now names a different point.
        For Each line As List(Of Point) In lines
            For i As Integer = (line.Count - 2) To 1 Step -1
                If line(i).X = line(i + 1).X Then
                    If line(i).X = line(i - 1).X Then
                        If line(i + 1).Y > line(i).Y AndAlso line(i).Y > line(i - 1).Y Then
                            line.RemoveAt(i)
                            Continue For
                        End If

                        If line(i + 1).Y < line(i).Y AndAlso line(i).Y < line(i - 1).Y Then
                            line.RemoveAt(i)
                        End If
                    End If
                End If
            Next
        Next
        ' Same pruning for horizontally aligned points, compared by X.
        For Each line As List(Of Point) In lines
            For i As Integer = (line.Count - 2) To 1 Step -1
                If line(i).Y = line(i + 1).Y Then
                    If line(i).Y = line(i - 1).Y Then
                        If line(i + 1).X > line(i).X AndAlso line(i).X > line(i - 1).X Then
                            line.RemoveAt(i)
                            Continue For
                        End If

                        If line(i + 1).X < line(i).X AndAlso line(i).X < line(i - 1).X Then
                            line.RemoveAt(i)
                        End If
                    End If
                End If
            Next
        Next

        Return lines

    End Function
    ''' <summary>
    ''' Builds the leg from rootList(0) to rootList(1) and sets isRight for the leg that follows.
    ''' spaceSize is the horizontal offset only; the vertical offsets are fixed here.
    ''' </summary>
    Private Function createLineStart(ByVal rootList As List(Of SdoShape), ByVal spaceSize As Integer, ByRef isRight As Boolean, ByRef lineMarks As List(Of List(Of Point))) As List(Of Point)

        Dim line As New List(Of Point)

        Dim startPoint As Point = Nothing
        Dim zeroPoint As Point = Nothing

        Dim temSpaceSize As New Point(-10, 30)

        Dim u0Point As Point = rootList(0).Pin.ToPoint + temSpaceSize
        Dim u1Point As Point = rootList(1).Pin.ToPoint + temSpaceSize

        ' Shapes on the same row as shape 0, by rounded pin Y. u0MostTopPoint and
        ' u0MostBottomPoint hold the smallest and largest pin X on that row.
        Dim sameRowList As IEnumerable(Of SdoShape) = rootList.Where(Function(item) item.Pin.ToPoint.Y = rootList(0).Pin.ToPoint.Y)
        Dim topPoint As Double = sameRowList.OrderByDescending(Function(item) item.Pin.ToPoint.Y).First.Pin.Y
        Dim topRowList As IEnumerable(Of SdoShape) = sameRowList.Where(Function(item) item.Pin.Y = topPoint)
        Dim u0MostTopPoint As Double = topRowList.Min(Function(item) item.Pin.X)
        Dim u0MostBottomPoint As Double = topRowList.Max(Function(item) item.Pin.X)
        Dim u0X As Double = rootList(0).Pin.X

        Dim diff As Point = u0Point - u1Point

        ' Start is 30 above shape 0's pin (pin.Y + 30 - 60), then moved 20 sideways and 20 further
        ' up below.
        startPoint = u0Point
        startPoint.Y -= 60
        Dim tmpStartPoint As Point = startPoint

        Dim temXSpaceSize As Integer = spaceSize
        ' The sideways offset is negative when shape 1 is to the right on the same row, or, across
        ' rows, when shape 0 lies in the left half of its row.
        If diff.Y = 0 Then
            If diff.X < 0 Then
                temXSpaceSize *= -1
            End If
        ElseIf u0X <= u0MostTopPoint + (u0MostBottomPoint - u0MostTopPoint) / 2 Then
            temXSpaceSize *= -1
        End If
        startPoint.X += temXSpaceSize
        startPoint.Y -= spaceSize
        Dim endPoint As Point = startPoint

        ' With the between-outdoor-unit wire shown and several outdoor units, the leg starts 5
        ' units inside the root shape's left edge and rises straight to the start level.
        If _ts.Document.Properties.ShowBetweenOudWire AndAlso _ts.OutdoorUnits.Count > 1 Then

            Dim rootShape As SdoShape = rootList(0)

            Dim startP As New Point(rootShape.Pin.X - rootShape.Width / 2 + 5, rootShape.Pin.Y - 25)
            line.Add(startP)

            If temXSpaceSize < 0 Then
                startP.Y = endPoint.Y + 5
            Else
                startP.Y = endPoint.Y
            End If

            line.Add(startP)

        Else
            line.Add(tmpStartPoint)

        End If

        line.Add(startPoint)

        If diff.X < 0 Then
            isRight = True
        Else
            isRight = False
        End If

        Dim tmpType As LineMarkType = LineMarkType.Horizontal

        ' LeftToRight routing goes around the left side and then along grid lines, returning
        ' early. It expects at least one shape left of rootList(0), since Min is taken over that
        ' set.
        If rootingType = RootingTypes.LeftToRight Then
            startPoint.Y -= 20
            line.Add(New Point(startPoint))

            Dim tmpList As IEnumerable(Of SdoShape) = rootList.Where(Function(item) item.Pin.X < rootList(0).Pin.X)
            startPoint.X = tmpList.Min(Function(item) item.Pin.X) - 140

            If startPoint.X < 0 Then
                startPoint.X = 10
            ElseIf startPoint.X >= _ts.CanvasBlockCount_X * 200 Then
                startPoint.X = _ts.CanvasBlockCount_X * 200 - 10
            End If

            line.Add(startPoint)

            zeroPoint = startPoint
            ' Snaps to the nearest 200 block line near shape 1, plus 40. Example: u1Point.Y = 530
            ' gives 2.65, rounded to 3, so 640.
            startPoint.Y = Convert.ToInt32(u1Point.Y / 200) * 200 + 40
            If startPoint.Y >= _ts.CanvasBlockCount_Y * 200 Then
                startPoint.Y = _ts.CanvasBlockCount_Y * 200 - 10
            End If
            line.Add(startPoint)

            drawWiringU1U2Text(startPoint, u1Point + New Point(20, 0))

            Dim linePoint As Point = startPoint
            ' Example: u1Point.X = 330 gives 1.65 + 1 = 2.65, rounded to 3, so X = 640, the block
            ' line right of shape 1 plus 40.
            startPoint.X = Convert.ToInt32(u1Point.X / 200 + 1) * 200 + 40
            If startPoint.X >= _ts.CanvasBlockCount_X * 200 Then
                startPoint.X = _ts.CanvasBlockCount_X * 200 - 10
            End If
            line.Add(startPoint)

            linePoint.X -= (linePoint.X - startPoint.X) / 2
            createLineMark(linePoint, lineMarks, tmpType)

            startPoint.Y = u1Point.Y + temSpaceSize.Y
            line.Add(startPoint)

            startPoint.X = u1Point.X + 30
            line.Add(startPoint)

            If IsVRF Then
                startPoint.Y = rootList(1).Pin.ToPoint.Y
            Else
                startPoint.Y = u1Point.Y
            End If
            line.Add(startPoint)

            isRight = False

            Return line

        ElseIf diff.Y <= 0 Then
            startPoint.Y -= 20
            line.Add(New Point(startPoint))

            Dim isTestRight As Boolean = True
            ' Decides whether the first run goes right or left. It goes left whenever no unit
            ' lies right of rootList(0), and with no unit left of rootList(1) the run turns up
            ' at rootList(1) itself.
            If topRowList.Count > 1 Then
                If topRowList.Max(Function(item) item.Pin.X) = rootList(1).Pin.X OrElse rootList.Max(Function(item) item.Pin.X) <= rootList(0).Pin.X Then
                    isTestRight = False
                End If
            Else
                If rootList.Max(Function(item) item.Pin.X) <= rootList(0).Pin.X Then
                    isTestRight = False
                End If
            End If

            If isTestRight = True Then
                Dim tmpList As IEnumerable(Of SdoShape) = rootList.Where(Function(item) item.Pin.X > rootList(0).Pin.X)
                ' Turns 140 before the nearest shape right of shape 0.
                startPoint.X = tmpList.Min(Function(item) item.Pin.X) - 140
                isRight = True
            Else
                Dim tmpList As IEnumerable(Of SdoShape) = rootList.Where(Function(item) item.Pin.X < rootList(1).Pin.X)
                ' Turns 180 past the nearest shape left of shape 1, or at shape 1 itself if there
                ' is none.
                startPoint.X = If(tmpList.Any, tmpList.Max(Function(item) item.Pin.X) + 180, u1Point.X + 30)
                isRight = False
            End If

            If startPoint.X < 0 Then
                startPoint.X = 10
            ElseIf startPoint.X >= _ts.CanvasBlockCount_X * 200 Then
                startPoint.X = _ts.CanvasBlockCount_X * 200 - 10
            End If

            line.Add(startPoint)

            zeroPoint = startPoint
            startPoint.Y = rootList(1).Pin.ToPoint.Y + temSpaceSize.Y
            line.Add(startPoint)
        Else

            ' Shape 1 is at a smaller Y. When shape 0 is the rightmost on its row, the leg first
            ' crosses to shape 1's column and its label and mark become vertical.
            If u0X >= u0MostTopPoint AndAlso u0X <= u0MostBottomPoint Then

                If temXSpaceSize < 0 Then
                    isRight = True
                Else
                    isRight = False
                End If

                If u0X = u0MostBottomPoint Then
                    startPoint.X = rootList(1).Pin.ToPoint.X + 30
                    line.Add(startPoint)
                    tmpType = LineMarkType.Vertical
                End If

                If diff.X = 0 Then
                    startPoint.Y = u1Point.Y + temSpaceSize.Y
                    line.Add(startPoint)
                End If

            Else
                startPoint.Y = u1Point.Y + temSpaceSize.Y
                line.Add(startPoint)
            End If

        End If

        Dim tmpP As Point = startPoint

        If tmpType = LineMarkType.Vertical Then
            drawWiringU1U2Text(startPoint, u1Point + New Point(20, 0))
        Else
            ' Nothing compares equal to Point.Empty here, so a zeroPoint never set above falls
            ' back to the current corner as the label anchor.
            If zeroPoint = Nothing Then
                zeroPoint = startPoint
            End If

            If isRight Then
                drawWiringU1U2Text(zeroPoint, zeroPoint)
            Else
                zeroPoint.X -= 50
                drawWiringU1U2Text(zeroPoint, zeroPoint)
            End If

        End If

        ' u1Point.X + 30 equals rootList(1).Pin.X + 20, the X at which createLines starts the next
        ' leg.
        startPoint.X = u1Point.X + 30
        line.Add(startPoint)

        If IsVRF Then
            startPoint.Y = rootList(1).Pin.ToPoint.Y
        Else
            startPoint.Y = u1Point.Y
        End If
        line.Add(startPoint)

        ' The mark goes halfway between the last corner before this run and shape 1's column, at
        ' that corner's Y.
        tmpP.X -= (tmpP.X - startPoint.X) / 2
        createLineMark(tmpP, lineMarks, tmpType)

        Return line

    End Function
#End Region

End Class
