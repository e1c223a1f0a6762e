' Computes the vertex path of the control wire that joins the first two shapes of a unit list on a
' separated floor, and turns point lists into two-vertex polyline shapes on the page.
' createLineStartForSeparateFloor reads the rootingType, autoWiringRootGoToIn and
' autoWiringFirstRootRight fields to choose a route. It widens the shared autoWiringFirstMinX/MaxX
' extent, reports through isRight which side the wire ends on, places the U1U2 label via
' drawWiringU1U2Text, and appends crossing ticks to lineMarks through createLineMark. Ticks and
' wire paths are both lists of point lists, the form drawingWiring takes; drawingWiringOnce draws
' a single list.
Imports System.Drawing
Imports Belnedex.DrawingObjects

Partial Public Class AutoWiring
#Region " Member "

    '*****************************************************************************
    ' 【関 数 名】: drawingWiring
    ' 【機能説明】: 配線をSHAPEODBへ描く
    ' 【戻 り 値】: NOTHING
    ' 【機能詳細】: 
    ' 【 備 考 】: 
    '*****************************************************************************
    '20130208 自動配管機能作成
    ''' <summary>
    ''' 上下分離階の配管設定
    ''' </summary>
    ''' <param name="rootList"></param>
    ''' <param name="spaceSize"></param>
    ''' <param name="isRight"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function createLineStartForSeparateFloor(ByVal rootList As List(Of SdoShape), ByVal spaceSize As Integer, ByRef isRight As Boolean, ByRef lineMarks As List(Of List(Of Point))) As List(Of Point)
        ' Returns the ordered vertices of the path from rootList(0) (IU1) to rootList(1) (IU2), so
        ' rootList needs at least two shapes. Both pins are shifted by IU1Correction, so IU1Pos
        ' and IU2Pos sit 10 left of and 30 below each pin. Later steps add that 30 again, or stop
        ' at the pin Y, to land relative to pin level.
        Dim result As New List(Of Point)
        Dim p_start0 As New Point
        Dim p_end0 As New Point
        Dim IU1Correction As New Point(-10, 30)
        Dim IU1Pos As Point = rootList(0).Pin.ToPoint + IU1Correction
        Dim IU2Pos As Point = rootList(1).Pin.ToPoint + IU1Correction
        ' Adding the same correction to both sides makes this an exact match on IU1's pin Y.
        ' MaxPosY and List_Horizohtal then narrow the set to the shapes with the largest Y, and
        ' Min_Same_X/Max_Same_X give that row's horizontal span.
        Dim List_Same_Y = From item As SdoShape In rootList
                          Where (IU1Pos.Y = item.Pin.ToPoint.Y + IU1Correction.Y)
        Dim MaxPosY = (From item In List_Same_Y
                       Order By item.Pin.ToPoint.Y Descending).First.Pin.Y
        Dim List_Horizohtal = From item As SdoShape In List_Same_Y
                              Where (item.Pin.ToPoint.Y = MaxPosY)

        Dim Min_Same_X As Double = Aggregate item As SdoShape In List_Horizohtal
                                   Into Min(item.Pin.X)
        Dim Max_Same_X As Double = Aggregate item As SdoShape In List_Horizohtal
                                   Into Max(item.Pin.X)
        Dim IU1_X As Double = rootList(0).Pin.X
        ' Distance is IU1 minus IU2. A negative X means IU1 is left of IU2, and a negative Y means
        ' IU1 has the smaller Y.
        Dim Distance As Point = IU1Pos - IU2Pos
        ' The path starts 60 above IU1Pos, which is 30 above IU1's pin. IU1Top keeps that point,
        ' and the extent fields start from its X.
        p_start0 = IU1Pos
        p_start0.Y = p_start0.Y - 60
        Dim IU1Top = p_start0
        autoWiringFirstMinX = p_start0.X
        autoWiringFirstMaxX = p_start0.X
        Dim VerticalEnd As Point
        ' moveX is the horizontal step off IU1Top. On a shared row it steps left when IU1 is left
        ' of IU2; across rows it steps left when IU1 sits at or left of the midpoint of its row's
        ' span. Example: spaceSize 10, IU1 pin (200,300) and IU2 pin (400,300) give IU1Pos
        ' (190,330) and Distance (-200,0), so moveX is -10 and p_start0 ends at (180,260) after
        ' the spaceSize rise.
        Dim moveX As Integer = spaceSize
        'IU2⇒IU1か?IU1⇒IU2か
        If Distance.Y = 0 Then
            If Distance.X < 0 Then
                moveX = moveX * -1
            End If
        Else
            If IU1_X <= Min_Same_X + (Max_Same_X - Min_Same_X) / 2 Then
                moveX = moveX * -1
            End If
        End If
        p_start0.X += moveX
        '赤点UPPER
        p_start0.Y -= spaceSize
        VerticalEnd = p_start0

        ' With ShowBetweenOudWire on, more than one outdoor unit and IU1 being one, the path
        ' begins half the shape's width left of its pin plus 5, and 25 above the pin. It then runs
        ' straight up to VerticalEnd's row (5 lower when stepping left) before turning toward
        ' p_start0; otherwise it begins at IU1Top.
        If _ts.Document.Properties.ShowBetweenOudWire AndAlso _ts.OutdoorUnits.Count > 1 AndAlso TypeOf rootList(0).Tag Is OutdoorUnit Then
            Dim currentSdo = rootList(0)
            Dim sPoint As Point = New Point(currentSdo.Pin.X - currentSdo.Width / 2 + 5, currentSdo.Pin.Y - 25)
            result.Add(sPoint)
            If moveX < 0 Then
                sPoint.Y = VerticalEnd.Y + 5
            Else
                sPoint.Y = VerticalEnd.Y
            End If
            result.Add(sPoint)
        Else
            '開始点を追加
            result.Add(IU1Top)
        End If

        result.Add(p_start0)

        ' Here isRight only reflects whether IU1 is left of IU2; later branches may overwrite it.
        If Distance.X < 0 Then
            isRight = True
        Else
            isRight = False
        End If
        ' autoWiringFirstMinX/MaxX track the horizontal extent of the corners added; the same
        ' min/max update is repeated after lane corners further on.
        If autoWiringFirstMinX > p_start0.X Then
            autoWiringFirstMinX = p_start0.X
        End If
        If autoWiringFirstMaxX < p_start0.X Then
            autoWiringFirstMaxX = p_start0.X
        End If
        Dim currentMarkType As LineMarkType = LineMarkType.Horizontal
        ' Left-to-right route: rise another 20, then move to a vertical lane 140 left of the
        ' leftmost shape lying beyond IU1Pos on IU2's side, but never right of 60 left of IU2Pos.
        ' The lane is clamped to the canvas width of CanvasBlockCount_X blocks of 200. The Min
        ' needs at least one shape on that side.
        If rootingType = RootingTypes.LeftToRight Then
            p_start0.Y -= 20
            result.Add(New Point(p_start0))
            Dim IUXList = From item As SdoShape In rootList
                          Where (Distance.Y < 0 AndAlso item.Pin.Y > IU1Pos.Y) OrElse (Distance.Y > 0 AndAlso item.Pin.Y < IU1Pos.Y)
            p_start0.X = (Aggregate item As SdoShape In IUXList
                                   Into Min(item.Pin.X)) - 140
            If p_start0.X > IU2Pos.X - 60 Then p_start0.X = IU2Pos.X - 60
            If p_start0.X < 0 Then
                p_start0.X = 20
            ElseIf p_start0.X >= _ts.CanvasBlockCount_X * 200 Then
                p_start0.X = _ts.CanvasBlockCount_X * 200 - 10
            End If

            ' Go-in variant: drop down the lane to 60 below IU2's pin, run across to 20 right of
            ' the pin, then go up to pin level under VRF or to 30 below the pin otherwise. The
            ' tick goes halfway along the horizontal run, and because the path ends on IU2's
            ' right, isRight is True.
            If autoWiringRootGoToIn Then
                result.Add(p_start0)
                If autoWiringFirstMinX > p_start0.X Then
                    autoWiringFirstMinX = p_start0.X
                End If
                If autoWiringFirstMaxX < p_start0.X Then
                    autoWiringFirstMaxX = p_start0.X
                End If
                p_end0 = p_start0
                p_start0.Y = Convert.ToInt32(IU2Pos.Y / 200) * 200 + 40
                p_start0.Y = IU2Pos.Y + IU1Correction.Y
                result.Add(p_start0)
                drawWiringU1U2Text(p_start0, IU2Pos + New Point(20, 0))
                Dim wire1X As Point = p_start0
                ' Halfway point: wire1X.X + (IU2Pos.X - wire1X.X) / 2, so a lane at 100 and an
                ' IU2Pos.X of 390 put the tick at X 245.
                wire1X.X = wire1X.X + (IU2Pos.X - p_start0.X) / 2
                createLineMark(wire1X, lineMarks, currentMarkType)
                p_start0.X = IU2Pos.X + 30
                result.Add(p_start0)
                If IsVRF Then
                    p_start0.Y = rootList(1).Pin.ToPoint.Y
                Else
                    p_start0.Y = IU2Pos.Y
                End If

                result.Add(p_start0)
                isRight = True
            Else
                ' When IU1 is lower than IU2, the lane is nudged another 20 left.
                If IU1Pos.Y > IU2Pos.Y Then
                    p_start0.X -= 20
                End If
                ' Right-hand variant: the lane sits 100 right of the rightmost pin in rootList and
                ' drops to 60 below IU2's pin. The label is placed at the foot of the drop, with a
                ' vertical tick halfway down it.
                If autoWiringFirstRootRight Then
                    Dim LastXList = rootList.Select(Of Double)(Function(item) item.Pin.X).OrderByDescending(Function(itemX) itemX)
                    p_start0.X = LastXList.First + 100
                    result.Add(p_start0)
                    If autoWiringFirstMinX > p_start0.X Then
                        autoWiringFirstMinX = p_start0.X
                    End If
                    If autoWiringFirstMaxX < p_start0.X Then
                        autoWiringFirstMaxX = p_start0.X
                    End If
                    Dim wire1X As Point = p_start0

                    p_start0.Y = IU2Pos.Y + IU1Correction.Y
                    result.Add(p_start0)
                    drawWiringU1U2Text(p_start0, IU2Pos + New Point(20, 0))
                    currentMarkType = LineMarkType.Vertical
                    ' Midpoint of the drop: wire1X.Y - (wire1X.Y - p_start0.Y) / 2, so 240 and 360
                    ' give 300.
                    wire1X.Y = wire1X.Y - (wire1X.Y - p_start0.Y) / 2
                    createLineMark(wire1X, lineMarks, currentMarkType)
                Else
                    ' Default variant: go down to a row 40 below a 200-unit grid line near IU2,
                    ' then cross to a lane 40 right of the grid line past IU2, then drop to 60
                    ' below IU2's pin. Convert.ToInt32 rounds halves to even.
                    result.Add(p_start0)
                    If autoWiringFirstMinX > p_start0.X Then
                        autoWiringFirstMinX = p_start0.X
                    End If
                    If autoWiringFirstMaxX < p_start0.X Then
                        autoWiringFirstMaxX = p_start0.X
                    End If
                    '折り返し点記録
                    p_end0 = p_start0
                    ' Example: IU2Pos.Y 330 gives 1.65, which rounds to 2, so the row is Y 440; if
                    ' IU1 is lower than IU2, the row moves one block up to 240. Rows beyond
                    ' CanvasBlockCount_Y blocks are clamped to 10 above the canvas bottom.
                    p_start0.Y = Convert.ToInt32(IU2Pos.Y / 200) * 200 + 40
                    If IU1Pos.Y > IU2Pos.Y Then
                        p_start0.Y = (Convert.ToInt32(IU2Pos.Y / 200) - 1) * 200 + 40
                    End If
                    If p_start0.Y >= _ts.CanvasBlockCount_Y * 200 Then
                        p_start0.Y = _ts.CanvasBlockCount_Y * 200 - 10
                    End If
                    result.Add(p_start0)
                    drawWiringU1U2Text(p_start0, IU2Pos + New Point(20, 0))
                    Dim wire1X As Point = p_start0
                    ' Example: IU2Pos.X 390 gives 1.95 + 1 = 2.95, which rounds to 3, so the lane
                    ' is X 640, clamped to 10 inside the canvas width. The tick goes halfway along
                    ' the horizontal run that ends here.
                    p_start0.X = Convert.ToInt32(IU2Pos.X / 200 + 1) * 200 + 40
                    If p_start0.X >= _ts.CanvasBlockCount_X * 200 Then
                        p_start0.X = _ts.CanvasBlockCount_X * 200 - 10
                    End If
                    result.Add(p_start0)
                    wire1X.X = wire1X.X - (wire1X.X - p_start0.X) / 2
                    createLineMark(wire1X, lineMarks, currentMarkType)
                    p_start0.Y = IU2Pos.Y + IU1Correction.Y
                    result.Add(p_start0)
                End If

                ' Both non-go-in variants finish 20 right of IU2's pin, then at pin level (VRF) or
                ' 30 below it, and isRight becomes False.
                p_start0.X = IU2Pos.X + 30
                result.Add(p_start0)
                If IsVRF Then
                    p_start0.Y = rootList(1).Pin.ToPoint.Y
                Else
                    p_start0.Y = IU2Pos.Y
                End If
                result.Add(p_start0)
                isRight = False
            End If
        Else
            ' Other routings, with IU1 on IU2's row or at a smaller Y: rise 20, then loop round
            ' the units. By default the loop is clockwise, via a lane 140 left of the leftmost
            ' shape whose pin Y is at least IU2Pos.Y. It turns counter-clockwise, via a lane 180
            ' right of the rightmost shape above IU2Pos.Y, when IU2 is the rightmost shape of
            ' IU1's row, or, for a one-shape row, when that shape lies left of IU1.
            If Distance.Y <= 0 Then
                p_start0.Y -= 20
                result.Add(New Point(p_start0))
                Dim clockwise As Boolean = True '時計周り
                If List_Horizohtal.Count > 1 Then
                    If List_Horizohtal.Max(Function(item) item.Pin.X) = rootList(1).Pin.X Then
                        clockwise = False '反時計周りへ
                    End If
                Else
                    If List_Horizohtal.Max(Function(item) item.Pin.X) < rootList(0).Pin.X Then
                        clockwise = False '反時計周りへ
                    End If
                End If
                If clockwise Then
                    Dim IUXList = From item As SdoShape In rootList
                                  Where item.Pin.Y >= IU2Pos.Y
                    p_start0.X = IUXList.Min(Function(item) item.Pin.X) - 140
                    isRight = True
                Else
                    Dim IUXList = From item As SdoShape In rootList
                                  Where item.Pin.Y < IU2Pos.Y
                    p_start0.X = IUXList.Max(Function(item) item.Pin.X) + 180
                    isRight = False
                End If
                ' The lane is clamped to between X 10 and 10 inside the canvas width. Its corner
                ' is kept in p_end0 for the label, and the path then drops to 60 below IU2's pin.
                If p_start0.X < 0 Then
                    p_start0.X = 10
                ElseIf p_start0.X >= _ts.CanvasBlockCount_X * 200 Then
                    p_start0.X = _ts.CanvasBlockCount_X * 200 - 10
                End If
                result.Add(p_start0)
                p_end0 = p_start0
                p_start0.Y = IU2Pos.Y + IU1Correction.Y
                result.Add(p_start0)
            Else
                ' When IU1 lies within its row's span, isRight follows moveX. If IU1 is the row's
                ' rightmost shape, the path first crosses to 20 right of IU2's pin and the tick
                ' becomes vertical; if IU1 and IU2 share X, it drops to 60 below IU2's pin.
                ' Outside the span, the path only drops.
                If Min_Same_X <= IU1_X AndAlso IU1_X <= Max_Same_X Then
                    If moveX < 0 Then
                        isRight = True
                    Else
                        isRight = False
                    End If
                    If IU1_X = Max_Same_X Then
                        p_start0.X = IU2Pos.X + 30
                        result.Add(p_start0)
                        currentMarkType = LineMarkType.Vertical
                    End If
                    If Distance.X = 0 Then
                        p_start0.Y = IU2Pos.Y + IU1Correction.Y
                        result.Add(p_start0)
                    End If
                Else
                    p_start0.Y = IU2Pos.Y + IU1Correction.Y
                    result.Add(p_start0)
                End If
            End If
            ' IU1Dot keeps the last corner before the final run, so the tick can go halfway
            ' between it and the end column. With a horizontal tick, the label goes at p_end0, or
            ' at the current point if no lane corner was recorded (p_end0 still the default
            ' Point). The label is shifted 50 left when the wire ends on the left.
            Dim IU1Dot = p_start0
            If currentMarkType = LineMarkType.Vertical Then
                drawWiringU1U2Text(p_start0, IU2Pos + New Point(20, 0))
            Else
                If p_end0 = New Point Then
                    p_end0 = p_start0
                End If
                Dim UU As Point = p_end0
                If isRight Then
                    drawWiringU1U2Text(UU, UU)
                Else
                    UU.X = UU.X - 50
                    drawWiringU1U2Text(UU, UU)
                End If
            End If
            p_start0.X = IU2Pos.X + 30
            result.Add(p_start0)
            If IsVRF Then
                p_start0.Y = rootList(1).Pin.ToPoint.Y
            Else
                p_start0.Y = IU2Pos.Y
            End If
            result.Add(p_start0)
            ' Example: IU1Dot.X 180 and an end X of 410 give 180 - (180 - 410) / 2 = 295.
            IU1Dot.X = IU1Dot.X - (IU1Dot.X - p_start0.X) / 2

            createLineMark(IU1Dot, lineMarks, currentMarkType)

        End If

        Return result
    End Function

    ''' <summary>
    ''' LineMark生成
    ''' </summary>
    ''' <param name="targetPos">作成ポイント位置(Vertical:配線位置から-θ°上の位置 Horizontal:配線位置)</param>
    ''' <param name="lineMarks">格納するリスト</param>
    ''' <remarks></remarks>
    Private Sub createLineMark(targetPos As Point, ByRef lineMarks As List(Of List(Of Point)), Optional markType As LineMarkType = LineMarkType.Horizontal)
        ' Instance overload: it passes this object's IsVRF and never asks for the extra third
        ' stroke.
        createLineMark(targetPos, lineMarks, IsVRF, markType, False)
    End Sub
    ''' <summary>
    ''' LineMark生成
    ''' </summary>
    ''' <param name="targetPos">作成ポイント位置(Vertical:配線位置から-θ°上の位置 Horizontal:配線位置)</param>
    ''' <param name="lineMarks">格納するリスト</param>
    ''' <remarks></remarks>
    Public Shared Sub createLineMark(targetPos As Point, ByRef lineMarks As List(Of List(Of Point)), isVRF As Boolean, Optional markType As LineMarkType = LineMarkType.Horizontal, Optional isUpLineCount As Boolean = False)
        ' Strokes are 8 long for VRF or with isUpLineCount, otherwise 4. wiringMark_half (4 or 2)
        ' is both each stroke's half-length and the spacing between parallel strokes. Each call
        ' appends two strokes, or three when isUpLineCount is set and isVRF is not.
        Dim wiringMark_length As Integer = 0
        '20180521 "-"が2つ記録される場合がある。1つのみとするようにした。
        If isVRF Then wiringMark_length = 8 Else If isUpLineCount Then wiringMark_length = 8 Else wiringMark_length = 4
        '↑markが隠れるのを防ぐためlength2倍化。VRF追加の場合もさらに2倍化。
        Dim wiringMark_half As Integer = wiringMark_length / 2
        Dim _lineMark As List(Of Point)
        ' Despite its name, tanTheta is passed to Math.Sin and Math.Cos, so it acts as an angle in
        ' radians. Each stroke runs from targetPos + (xRad, yRad) to targetPos - (xRad, yRad), so
        ' it is centred on its anchor. CInt rounds each coordinate, halves to even.
        Dim tanTheta As Decimal = 0.1D
        Dim xRad, yRad As Decimal

        Select Case markType
            ' The second stroke is shifted by half of wiringMark_half on both axes, and the
            ' optional third stroke by the same amount the opposite way.
            Case LineMarkType.Slash
                tanTheta = 5.49778714378214D
                xRad = Math.Sin(tanTheta) * wiringMark_half
                yRad = Math.Cos(tanTheta) * wiringMark_half
                _lineMark = New List(Of Point)
                _lineMark.Add(New Point(CInt(targetPos.X + xRad), CInt(targetPos.Y + yRad)))
                _lineMark.Add(New Point(CInt(targetPos.X - xRad), CInt(targetPos.Y - yRad)))
                lineMarks.Add(_lineMark)
                _lineMark = New List(Of Point)
                _lineMark.Add(New Point(CInt(targetPos.X + xRad + wiringMark_half / 2), CInt(targetPos.Y + yRad + wiringMark_half / 2)))
                _lineMark.Add(New Point(CInt(targetPos.X - xRad + wiringMark_half / 2), CInt(targetPos.Y - yRad + wiringMark_half / 2)))
                lineMarks.Add(_lineMark)
                If isUpLineCount AndAlso Not isVRF Then
                    _lineMark = New List(Of Point)
                    _lineMark.Add(New Point(CInt(targetPos.X + xRad - wiringMark_half / 2), CInt(targetPos.Y + yRad - wiringMark_half / 2)))
                    _lineMark.Add(New Point(CInt(targetPos.X - xRad - wiringMark_half / 2), CInt(targetPos.Y - yRad - wiringMark_half / 2)))
                    lineMarks.Add(_lineMark)
                End If
            ' Parallel strokes are stacked wiringMark_half apart in Y. For example, with length 8
            ' and targetPos (100,200), the second stroke is centred at (100,204) and the optional
            ' third at (100,196).
            Case LineMarkType.Vertical
                tanTheta = 1.22173047639603D
                xRad = Math.Sin(tanTheta) * wiringMark_half
                yRad = Math.Cos(tanTheta) * wiringMark_half
                _lineMark = New List(Of Point)
                _lineMark.Add(New Point(CInt(targetPos.X + xRad), CInt(targetPos.Y + yRad)))
                _lineMark.Add(New Point(CInt(targetPos.X - xRad), CInt(targetPos.Y - yRad)))
                lineMarks.Add(_lineMark)
                _lineMark = New List(Of Point)
                _lineMark.Add(New Point(CInt(targetPos.X + xRad), CInt(targetPos.Y + yRad + wiringMark_half)))
                _lineMark.Add(New Point(CInt(targetPos.X - xRad), CInt(targetPos.Y - yRad + wiringMark_half)))
                lineMarks.Add(_lineMark)
                If isUpLineCount AndAlso Not isVRF Then
                    _lineMark = New List(Of Point)
                    _lineMark.Add(New Point(CInt(targetPos.X + xRad), CInt(targetPos.Y + yRad - wiringMark_half)))
                    _lineMark.Add(New Point(CInt(targetPos.X - xRad), CInt(targetPos.Y - yRad - wiringMark_half)))
                    lineMarks.Add(_lineMark)
                End If
            ' Horizontal and any other mark type space the strokes wiringMark_half apart along X
            ' instead.
            Case Else
                tanTheta = 0.436332312998582D
                xRad = Math.Sin(tanTheta) * wiringMark_half
                yRad = Math.Cos(tanTheta) * wiringMark_half
                _lineMark = New List(Of Point)
                _lineMark.Add(New Point(CInt(targetPos.X + xRad), CInt(targetPos.Y + yRad)))
                _lineMark.Add(New Point(CInt(targetPos.X - xRad), CInt(targetPos.Y - yRad)))
                lineMarks.Add(_lineMark)
                _lineMark = New List(Of Point)
                _lineMark.Add(New Point(CInt(targetPos.X + xRad + wiringMark_half), CInt(targetPos.Y + yRad)))
                _lineMark.Add(New Point(CInt(targetPos.X - xRad + wiringMark_half), CInt(targetPos.Y - yRad)))
                lineMarks.Add(_lineMark)
                If isUpLineCount AndAlso Not isVRF Then
                    _lineMark = New List(Of Point)
                    _lineMark.Add(New Point(CInt(targetPos.X + xRad - wiringMark_half), CInt(targetPos.Y + yRad)))
                    _lineMark.Add(New Point(CInt(targetPos.X - xRad - wiringMark_half), CInt(targetPos.Y - yRad)))
                    lineMarks.Add(_lineMark)
                End If
        End Select
    End Sub

    ''' <summary>
    ''' 配管描画：共通部分
    ''' </summary>
    ''' <param name="layer">対象レイヤー</param>
    ''' <param name="rcTag">全系統分離階 (ACモデル用)</param>
    ''' <param name="oderBack">一番手前(False)/一番奥(True)</param>
    ''' <remarks></remarks>
    Protected Sub drawingWiring(ByVal layer As GlobalModule.ReservedLayerKeys, ByVal lines As List(Of List(Of Point)), ByVal lineColor As Color, Optional manualWires As List(Of ControlWire) = Nothing, Optional instdiagTag As GlobalModule.InstDiagramViewOption = GlobalModule.InstDiagramViewOption.none, Optional rcTag As RmcTagItem = Nothing, Optional oderBack As Boolean = False)
        ' Each list in lines is a path, and every pair of consecutive points becomes its own
        ' two-vertex polyline on the layer, chained through startPoint. A one-point list draws
        ' nothing, and each list needs at least one point for points(0).
        Dim line As SdoPolylineShape = Nothing
        Dim startPoint As Point
        Dim endPoint As Point
        ' Manual wires apply only when the list is non-empty and has exactly as many entries as
        ' lines, so entry n styles path n; otherwise they are all ignored.
        Dim hasManualWire As Boolean = Not (manualWires Is Nothing OrElse Not manualWires.Any) AndAlso (lines.Count = manualWires.Count)
        Dim index As Integer = 0
        For Each points In lines
            startPoint = points(0)
            Dim manualW As SdoPolylineShape = Nothing
            If hasManualWire Then
                manualW = manualWires(index).Shape
                index += 1
            End If
            For i As Integer = 1 To points.LongCount - 1
                endPoint = points(i)
                line = _ts.SdoPage.Shapes.AddPolyline(layer)
                line.Vertexes.Add(startPoint.X, startPoint.Y)
                line.Vertexes.Add(endPoint.X, endPoint.Y)
                line.LineColor = lineColor
                ' Every segment copies both tip styles of the matching manual wire's shape, scaled
                ' to 0.03; a Nothing shape keeps the default tips.
                If hasManualWire AndAlso manualW IsNot Nothing Then
                    line.LineColor = lineColor
                    line.LineStartTipPointStyleInfo.Import(manualW.LineStartTipPointStyleInfo)
                    line.LineStartTipPointStyleInfo.ScaleHeight = 0.03
                    line.LineStartTipPointStyleInfo.ScaleWidth = 0.03
                    line.LineEndTipPointStyleInfo.Import(manualW.LineEndTipPointStyleInfo)
                    line.LineEndTipPointStyleInfo.ScaleHeight = 0.03
                    line.LineEndTipPointStyleInfo.ScaleWidth = 0.03
                End If
                line.LineWidth = lineWidth
                line.LinePrintWidth.Items.Clear()
                line.LineStyle = Drawing2D.DashStyle.Solid
                ' rcTag wins over instdiagTag; with neither, Tag is left as created.
                If rcTag IsNot Nothing Then
                    line.Tag = rcTag
                ElseIf instdiagTag <> 0 Then
                    line.Tag = instdiagTag
                End If
                If oderBack Then line.ZOrder(1)
                line.Refresh()
                ''20135022 帰零 主に自動配管機能にてPAC4.PAC5用配線を制御上記追加
                If _ts.isLargePAC AndAlso layer = GlobalModule.ReservedLayerKeys.ControlWiring AndAlso lineColor = GlobalModule.SpgDrawingConfig.ControlWire_U3U4 Then
                    Dim cw As ControlWire = _ts.ControlWires.Add
                    cw.Type = GlobalModule.ControlWireTypeKeys.U3U4
                    cw.Shape = line
                    cw.TakeInShapeParam()
                End If
                startPoint = endPoint
            Next
        Next
    End Sub

    ''' <summary>
    ''' 配管描画：共通部分
    ''' </summary>
    ''' <param name="layer">対象レイヤー</param>
    ''' <param name="parentObject">配管作成時の親オブジェクト</param>
    ''' <remarks></remarks>
    Protected Sub drawingWiringOnce(ByVal layer As GlobalModule.ReservedLayerKeys, ByVal lines As List(Of Point), ByVal lineColor As Color, Optional parentObject As Object = Nothing)
        ' Single-path form of drawingWiring: each consecutive pair becomes its own polyline tagged
        ' with parentObject (Nothing when omitted), with no manual-wire styling or ControlWire
        ' registration. lines needs at least one point.
        Dim startPoint As Point
        Dim endPoint As Point
        With lines
            startPoint = .Item(0)
            For i As Integer = 1 To .LongCount - 1
                endPoint = .Item(i)
                Dim line As SdoShape = _ts.SdoPage.Shapes.AddPolyline(layer)
                line.Vertexes.Add(startPoint.X, startPoint.Y)
                line.Vertexes.Add(endPoint.X, endPoint.Y)
                line.LineColor = lineColor
                line.LineWidth = lineWidth
                line.LinePrintWidth.Items.Clear()
                line.LineStyle = Drawing2D.DashStyle.Solid
                line.Tag = parentObject
                line.Refresh()
                startPoint = endPoint
            Next
        End With
    End Sub

#End Region

End Class
