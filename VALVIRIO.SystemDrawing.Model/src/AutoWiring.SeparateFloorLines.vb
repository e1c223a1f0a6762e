' Provides two helpers for automatic piping on floor-separated layouts. IsUnitOnTheFloor tests
' whether a floor's unit layer holds indoor units, or optionally outdoor units too.
' createLinesForSeparateFloor walks an ordered list of shapes and builds one orthogonal polyline
' for each consecutive pair. Each polyline takes a 30-unit diagonal step off the first pin, jogs
' to a bend column, runs vertically, then approaches the next pin, placing text through
' drawWiringU1U2Text and marks through createLineMark. The bend side flips after each height
' change and steers the next pair. A final pair that reverses vertical direction is routed around
' everything already drawn, and an optional riser line joins riserOneSidePoint to the nearest
' usable corner.
Imports System.Math
Imports Belnedex.DrawingObjects

Imports C1.Win.C1Command
Imports C1.Win.C1FlexGrid


Partial Public Class AutoWiring


#Region "1.0.起動制御パラメータ"

#End Region

#Region "3.2.排水管接続ポイント定義"

#End Region

    ''' <summary>
    ''' The result depends only on the Tag types of shapes on this floor's unit layer. With
    ''' IncOutUnit False it is True only when an IndoorUnit is present; with IncOutUnit True an
    ''' OutdoorUnit alone also counts. An empty layer gives False.
    ''' </summary>
    Protected Function IsUnitOnTheFloor(floorKey As Integer, Optional IncOutUnit As Boolean = False) As Boolean
        Dim result As Boolean = False
        Dim layerKey As GlobalModule.ReservedLayerKeys = GlobalModule.ReservedLayerKeys.Unit
        ' The generic Unit layer key is mapped to this floor's unit layer key, so only shapes
        ' belonging to floorKey are scanned.
        layerKey = CType(_ts.ConvertToFloorLayerKey(layerKey, floorKey), GlobalModule.ReservedLayerKeys)
        Dim floorShapes = _ts.SdoPage.Shapes.Where(Function(s) s.LayerKey = layerKey)
        Dim hasIndoorUnit As Boolean = False
        Dim hasOutdoorUnit As Boolean = False
        For Each floorShape In floorShapes
            If TypeOf floorShape.Tag Is IndoorUnit Then
                hasIndoorUnit = True
            ElseIf TypeOf floorShape.Tag Is OutdoorUnit Then
                hasOutdoorUnit = True
            End If
        Next
        If IncOutUnit Then
            If hasIndoorUnit OrElse hasOutdoorUnit Then
                result = True
            End If
        Else
            result = hasIndoorUnit
        End If
        Return result
    End Function

#Region "4.0.各配管向き定義"

    ''' <summary>
    ''' Returns one point list per connected pair of consecutive shapes in rootList, in list order.
    ''' Bend marks go into lineMarks, and riserOneSideLinePos may receive an extra riser line.
    ''' Non-ventilator calls need at least two shapes because rootList(1) is read before the loop.
    ''' With isVentilator the pair loop starts at index 0 and no start line is built.
    ''' </summary>
    Private Function createLinesForSeparateFloor(rootList As List(Of SdoShape),
                                                 ByRef lineMarks As List(Of List(Of Point)),
                                                 Optional isVentilator As Boolean = False) As List(Of List(Of Point))

        Dim result = New List(Of List(Of Point))
        ' Every pin is shifted by (20, 30) before routing, so sp and ep are offset pin positions,
        ' not raw pins.
        Dim offset As New Point(20, 30)
        Dim defOffsetY As Integer = 30 '一段の高さ // Y 1段分 = 30
        Dim DefNegaManeBend As Boolean = False '始点のMaifoldの左右 //' Maifoldの左右判定用
        Dim processedSdoList As New List(Of SdoShape) ' 処理した機器リスト
        Dim sp As New Point
        Dim ep As New Point
        Dim bp As New Point
        bp = Nothing
        ' hepNoMove keeps the first shape's offset pin for the avoidance check inside the loop;
        ' for ventilators it stays (-1,-1).
        Dim hepNoMove As Point = New Point(-1, -1)
        Dim sdonos = 0
        If isVentilator = True Then
            DefNegaManeBend = True
        Else
            ' The first shape is connected by createLineStartForSeparateFloor, so pair routing
            ' then starts at index 1.
            result.Add(createLineStartForSeparateFloor(rootList, 20, DefNegaManeBend, lineMarks))
            processedSdoList.Add(rootList(0))
            'initial setting
            hepNoMove = rootList(sdonos).Pin.ToPoint + offset
            sdonos += 1

        End If

        ' Later steps compare each current shape's Y with this value to nudge bend columns by 10,
        ' 20 or 30.
        Dim first_rootY As Integer = rootList(0).Pin.ToPoint.Y
        Dim process1 As Boolean
        ' process1 follows the bend side of the previous pair. process2 takes that side when the
        ' route crosses the last shape's height. The around-the-box route adds its detour leg only
        ' when the final side equals process2.
        process1 = DefNegaManeBend

        Dim process2 As Boolean
        process2 = Not process1

        ' These flags record whether the current start shape has a Y at least that of the last
        ' shape, or smaller. They are refreshed per pair to detect when a pair crosses that level.
        Dim startMaifoldY As Boolean = rootList(sdonos).Pin.Y >= rootList.Last.Pin.Y
        Dim endManifoldY As Boolean = rootList(sdonos).Pin.Y < rootList.Last.Pin.Y
        ' DefCurveY holds the signed Y change of the most recent pair whose heights differed. Its
        ' sign is compared with the final pair to spot a reversal. For ventilators it starts at 0
        ' because sdonos is 0.
        Dim DefCurveY As Integer = (rootList(sdonos).Pin.Y - rootList(0).Pin.Y) '次の機器が現在の機器よりどのぐらい上にあるか
        Dim isFrontRootHighAllow As Boolean = True
        Dim isFrontRootLowAllow As Boolean = True
        ' After this scan, isFrontRootHighAllow stays True only if every later shape has a larger
        ' Y than the first shape, and isFrontRootLowAllow only if every later shape has a smaller
        ' Y.
        For rootIndex = 1 To rootList.Count - 1
            If rootList(0).Pin.Y >= rootList(rootIndex).Pin.Y Then
                isFrontRootHighAllow = False
            End If
            If rootList(0).Pin.Y <= rootList(rootIndex).Pin.Y Then
                isFrontRootLowAllow = False
            End If
        Next
        ' When later shapes lie on both sides of, or level with, the first shape's height, the
        ' initial sign is reversed. Example: first Y 400, start Y 200, another shape at 600, so
        ' -200 becomes 200.
        If isFrontRootLowAllow = False AndAlso isFrontRootHighAllow = False Then
            DefCurveY = DefCurveY * -1
        End If

        Dim upPipingFlg = False
        ' Each pass connects rootList(cnvIndex) to rootList(cnvIndex + 1); stopping at Count - 2
        ' keeps the pair in range.
        For cnvIndex = sdonos To rootList.Count - 2
            Dim lines As New List(Of Point) ' 点の配列←1つの線分
            sp = rootList(cnvIndex).Pin.ToPoint + offset
            ep = rootList(cnvIndex + 1).Pin.ToPoint + offset
            '高所機器で縦配管を書くとき
            If cnvIndex = rootList.Count - 2 Then
                ' Only the final pair is tested. It is diverted when its Y step has the opposite
                ' sign to DefCurveY. It is also diverted when it is level, or no height change
                ' came before, and its X lies against the step side (smaller X when
                ' DefNegaManeBend is True, larger when False). Example: DefCurveY -100 and a
                ' larger final Y sets the flag.
                If DefCurveY < 0 Then
                    If rootList(cnvIndex + 1).Pin.Y > rootList(cnvIndex).Pin.Y Then
                        upPipingFlg = True
                    ElseIf rootList(cnvIndex + 1).Pin.Y = rootList(cnvIndex).Pin.Y Then
                        If DefNegaManeBend = True AndAlso rootList(cnvIndex + 1).Pin.X < rootList(cnvIndex).Pin.X Then
                            upPipingFlg = True
                        End If
                        If DefNegaManeBend = False AndAlso rootList(cnvIndex + 1).Pin.X > rootList(cnvIndex).Pin.X Then
                            upPipingFlg = True
                        End If
                    End If
                ElseIf DefCurveY > 0 Then
                    If rootList(cnvIndex + 1).Pin.Y < rootList(cnvIndex).Pin.Y Then
                        upPipingFlg = True
                    ElseIf rootList(cnvIndex + 1).Pin.Y = rootList(cnvIndex).Pin.Y Then
                        If DefNegaManeBend = True AndAlso rootList(cnvIndex + 1).Pin.X < rootList(cnvIndex).Pin.X Then
                            upPipingFlg = True
                        End If
                        If DefNegaManeBend = False AndAlso rootList(cnvIndex + 1).Pin.X > rootList(cnvIndex).Pin.X Then
                            upPipingFlg = True
                        End If
                    End If
                Else
                    If DefNegaManeBend = True AndAlso rootList(cnvIndex + 1).Pin.X < rootList(cnvIndex).Pin.X Then
                        upPipingFlg = True
                    End If
                    If DefNegaManeBend = False AndAlso rootList(cnvIndex + 1).Pin.X > rootList(cnvIndex).Pin.X Then
                        upPipingFlg = True
                    End If
                End If
                ' Leaving the loop skips this pair here; the block after the loop draws it
                ' instead.
                If upPipingFlg = True Then
                    Exit For
                End If

            End If
            ' Non-VRF lines start at the offset pin. VRF lines keep the offset X but start at the
            ' raw pin Y, 30 less than sp.Y.
            bp = sp
            If IsVRF = True Then
                ' Maifoldの水平線
                lines.Add(New Point(bp.X, rootList(cnvIndex).Pin.ToPoint.Y)) '始点追加
            Else
                ' Maifoldの水平線
                lines.Add(bp) '始点追加
            End If

            ' 機器の下方向ライン
            Dim dirP = sp - ep    '差分　方向　XYベクトル(XYで符号付きで出る）
            ' The diagonal step moves 30 toward larger X when DefNegaManeBend is True and toward
            ' smaller X otherwise, and always 30 toward larger Y.
            Dim defOffsetX = defOffsetY
            If DefNegaManeBend = False Then
                defOffsetX = defOffsetX * -1
            End If
            bp.X += defOffsetX
            bp.Y += defOffsetY

            lines.Add(bp)
            Dim bendPos As Nullable(Of Point) = Nothing
            Dim isVerticalBendPos = False
            ' Shapes at different heights get a bend column. defBendY is used as an X shift from
            ' the step point before the vertical run.
            If dirP.Y <> 0 Then
                Dim isYDirUp As Boolean = False
                Dim defBendX As Integer = bp.X
                Dim defBendY As Integer = 90
                If dirP.X < 0 AndAlso defOffsetX > 0 Then
                    ' Abs(dirP.X) / 200 is a floating division, so this adds about the full
                    ' horizontal distance when the next shape lies on the side the step points to.
                    ' Example: a +30 step with the next shape 400 to the right gives 90 + 400 =
                    ' 490.
                    defBendY += 200 * (Abs(dirP.X) / 200)
                End If
                If dirP.X > 0 AndAlso defOffsetX < 0 Then
                    defBendY += 200 * (Abs(dirP.X) / 200)
                End If


                If dirP.Y < 0 Then
                    isYDirUp = True
                End If
                ' Toward smaller X the shift is widened by 40 and made negative, so 90 becomes
                ' -130.
                If defOffsetX < 0 Then
                    defBendY += 40
                    defBendY = defBendY * (-1)
                End If
                ' When the next shape has a smaller Y, a negative shift moves 10 toward zero
                ' unless rooting is Right. A positive shift grows by 40 and loses 10 under Right
                ' rooting. The 10-unit changes apply only when the current Y is not smaller than
                ' first_rootY.
                If isYDirUp = False Then
                    If defBendY < 0 Then


                        If rootingType <> RootingTypes.Right Then
                            If first_rootY <= rootList(cnvIndex).Pin.ToPoint.Y Then
                                defBendY += 10
                            End If

                        End If

                    ElseIf defBendY > 0 Then
                        defBendY += 40
                        If rootingType = RootingTypes.Right Then
                            If first_rootY <= rootList(cnvIndex).Pin.ToPoint.Y Then
                                defBendY -= 10
                            End If
                        End If
                    End If
                End If


                ' With the step toward larger X, 210 more is added when the first shape's offset
                ' pin lies right of both ends and inside the pair's Y span, so the column passes
                ' beyond that pin.
                If DefNegaManeBend = True Then
                    If hepNoMove.X > ep.X AndAlso hepNoMove.X > sp.X AndAlso hepNoMove.Y <= sp.Y AndAlso hepNoMove.Y > ep.Y Then
                        defBendY += 210
                    End If
                End If

                bp.X += defBendY
                ' The column is clamped to the canvas width of CanvasBlockCount_X blocks of 200. A
                ' negative X becomes 10, or 40 for non-Right rooting under the first_rootY
                ' condition. X at or past the width becomes width - 20, or width - 40 for Right
                ' rooting under that condition.
                If bp.X < 0 Then
                    bp.X = 10
                    If rootingType <> RootingTypes.Right Then
                        If first_rootY <= rootList(cnvIndex).Pin.ToPoint.Y Then
                            bp.X += 30
                        End If
                    End If

                ElseIf bp.X >= _ts.CanvasBlockCount_X * 200 Then
                    ' 機器の右端の時は移動
                    bp.X = _ts.CanvasBlockCount_X * 200 - 20
                    If rootingType = RootingTypes.Right Then
                        If first_rootY <= rootList(cnvIndex).Pin.ToPoint.Y Then
                            bp.X -= 20
                        End If

                    End If

                End If


                ' If the pair crosses the last shape's height and the column falls between the
                ' next shape's X and the last shape's X, it leaves that span. It moves to 200
                ' right of the last shape when the last lies further right, or to 20 when it lies
                ' further left. These tests use raw pin X without the offset.
                If rootList(cnvIndex).Pin.Y < rootList.Last.Pin.Y Then
                    If rootList(cnvIndex + 1).Pin.Y >= rootList.Last.Pin.Y Then
                        If bp.X > rootList(cnvIndex + 1).Pin.X AndAlso bp.X < rootList.Last.Pin.X Then
                            bp.X = rootList.Last.Pin.X + 200
                        ElseIf bp.X <= rootList(cnvIndex + 1).Pin.X AndAlso bp.X > rootList.Last.Pin.X Then
                            bp.X = 20
                        End If
                    End If

                ElseIf rootList(cnvIndex + 1).Pin.Y < rootList.Last.Pin.Y Then
                    If bp.X > rootList(cnvIndex + 1).Pin.X AndAlso bp.X < rootList.Last.Pin.X Then
                        bp.X = rootList.Last.Pin.X + 200
                    ElseIf bp.X <= rootList(cnvIndex + 1).Pin.X AndAlso bp.X > rootList.Last.Pin.X Then
                        bp.X = 20
                    End If
                End If


                ' LEFT BEND WHEN OUTDOOR PIPING BEND
                If rootList(cnvIndex).Pin.Y < rootList(0).Pin.Y Then
                    ' When the pair crosses the first shape's height, the column steps by 100 in
                    ' the bend direction until it is outside autoWiringFirstMinX - 20 to
                    ' autoWiringFirstMaxX + 20. Example: with range 400 to 800 and bp.X 500, it
                    ' moves to 600, 700, 800, then 900 and stops.
                    If rootList(cnvIndex + 1).Pin.Y >= rootList(0).Pin.Y Then
                        Do
                            If autoWiringFirstMinX - 20 <= bp.X AndAlso bp.X <= autoWiringFirstMaxX + 20 Then
                                If DefNegaManeBend Then
                                    bp.X += 100
                                Else
                                    bp.X -= 100
                                End If
                            Else
                                Exit Do
                            End If
                        Loop

                    End If

                ElseIf rootList(cnvIndex + 1).Pin.Y < rootList(0).Pin.Y Then

                    ' Same sidestep for a crossing in the other vertical direction.
                    Do
                        If autoWiringFirstMinX - 20 <= bp.X AndAlso bp.X <= autoWiringFirstMaxX + 20 Then
                            If DefNegaManeBend Then
                                bp.X += 100
                            Else
                                bp.X -= 100
                            End If
                        Else
                            Exit Do
                        End If
                    Loop

                End If
                lines.Add(bp)
                ' The text offset follows the step side: -50 when stepping toward larger X, +50
                ' toward smaller X.
                Dim defManeY As Integer = -50
                If defOffsetX < 0 Then
                    defManeY = defManeY * -1
                End If
                ' If the column stayed within 10 of the step point, both text points sit at the
                ' vertical run's midpoint; otherwise they sit at the corner.
                If Abs(bp.X - defBendX) <= 10 Then
                    Dim defManeY_Y As Double = bp.Y - (bp.Y - ep.Y) / 2
                    drawWiringU1U2Text(New Point(bp.X + defManeY, defManeY_Y), New Point(bp.X, defManeY_Y))
                Else
                    drawWiringU1U2Text(New Point(bp.X + defManeY, bp.Y), bp)
                End If


                ' The mark goes midway along the vertical run. Subtracting dirP.Y next turns bp.Y
                ' from sp.Y + 30 into ep.Y + 30, so the remaining legs are horizontal and then
                ' vertical.
                bendPos = New Point(bp.X, bp.Y - (bp.Y - ep.Y) / 2)
                isVerticalBendPos = True
                ' カーブY分をbpに足す
                bp.Y -= dirP.Y
                lines.Add(bp)

                ' Each height change flips the bend side for the next pair.
                DefNegaManeBend = Not DefNegaManeBend
            Else
                ' 機器が同じ高さ
                DefNegaManeBend = bp.X < ep.X
                ' For level shapes the side becomes True when the next shape lies right of the
                ' step point, and the horizontal run gets the text.
                drawWiringU1U2Text(bp, ep)

            End If

            ' Level pairs have no bend position yet, so the mark goes at the middle of the
            ' horizontal run and is typed Horizontal.
            If bendPos Is Nothing Then
                bendPos = New Point(bp.X - (bp.X - ep.X) / 2, bp.Y)
            End If

            bp.X = ep.X
            lines.Add(bp)

            ' Non-VRF lines end exactly at ep, because bp.Y was ep.Y + 30. VRF lines end at the
            ' next shape's raw pin Y.
            If IsVRF Then
                bp.Y = rootList(cnvIndex + 1).Pin.ToPoint.Y
            Else
                bp.Y -= defOffsetY
            End If

            lines.Add(bp)
            processedSdoList.Add(rootList(cnvIndex))
            result.Add(lines)

            If bendPos IsNot Nothing Then
                Dim bendType As LineMarkType = LineMarkType.Horizontal
                If isVerticalBendPos Then
                    bendType = LineMarkType.Vertical
                End If
                createLineMark(bendPos.Value, lineMarks, bendType)
            End If
            ' process2 takes the previous side whenever this pair crossed the last shape's height,
            ' in either direction.
            If startMaifoldY = True AndAlso rootList(cnvIndex + 1).Pin.Y < rootList.Last.Pin.Y Then
                process2 = process1
            End If
            If endManifoldY = True AndAlso rootList(cnvIndex + 1).Pin.Y >= rootList.Last.Pin.Y Then
                process2 = process1
            End If
            startMaifoldY = rootList(cnvIndex + 1).Pin.Y >= rootList.Last.Pin.Y
            endManifoldY = rootList(cnvIndex + 1).Pin.Y < rootList.Last.Pin.Y

            ' DefCurveY changes only on a height change, so level pairs keep the sign of the last
            ' real rise or drop.
            process1 = DefNegaManeBend
            If rootList(cnvIndex + 1).Pin.Y <> rootList(cnvIndex).Pin.Y Then
                DefCurveY = rootList(cnvIndex + 1).Pin.Y - rootList(cnvIndex).Pin.Y
            End If


        Next
        ' The reversing final pair is routed around the bounding box of all points drawn so far.
        ' outMinStartP becomes the minimum X and Y and outMinEndP the maximum. With an empty
        ' result both stay at (0,0).
        If upPipingFlg = True Then
            Dim outMinStartP As New Point
            Dim outMinEndP As New Point
            Dim outKey As Boolean = False
            For Each row In result

                If outKey = False Then
                    outMinStartP.X = row(0).X
                    outMinStartP.Y = row(0).Y
                    outMinEndP.X = row(0).X
                    outMinEndP.Y = row(0).Y
                    outKey = True
                End If
                For i = 0 To row.Count - 1
                    If outMinStartP.X > row(i).X Then
                        outMinStartP.X = row(i).X
                    End If
                    If outMinStartP.Y > row(i).Y Then
                        outMinStartP.Y = row(i).Y
                    End If
                    If outMinEndP.X < row(i).X Then
                        outMinEndP.X = row(i).X
                    End If
                    If outMinEndP.Y < row(i).Y Then
                        outMinEndP.Y = row(i).Y
                    End If
                Next
            Next
            Dim Tindex As Integer
            Tindex = rootList.Count - 2
            Dim lines As New List(Of Point) ' 点の配列←1つの線分
            sp = rootList(Tindex).Pin.ToPoint + offset
            ep = rootList(Tindex + 1).Pin.ToPoint + offset

            bp = sp
            If IsVRF = True Then
                ' Maifoldの水平線
                lines.Add(New Point(bp.X, rootList(Tindex).Pin.ToPoint.Y)) '始点追加
            Else
                ' Maifoldの水平線
                lines.Add(bp) '始点追加
            End If

            ' 機器の下方向ライン
            Dim dirP = sp - ep    '差分　方向　XYベクトル(XYで符号付きで出る）
            Dim defOffsetX = defOffsetY
            If DefNegaManeBend = False Then
                defOffsetX = defOffsetX * -1
            End If
            bp.X += defOffsetX
            bp.Y += defOffsetY

            lines.Add(bp)
            Dim bendPos As Nullable(Of Point) = Nothing
            Dim isVerticalBendPos = False
            Dim defBendX As Integer = bp.X

            ' The column jumps outside the box on the bend side: 100 past the edge when sp lies on
            ' that edge, otherwise 20. Example: side True, box max X 900, sp.X 600 gives bp.X 920.
            If DefNegaManeBend Then
                If sp.X = outMinEndP.X Then
                    bp.X = outMinEndP.X + 100
                Else
                    bp.X = outMinEndP.X + 20
                End If
            Else
                If sp.X = outMinStartP.X Then
                    bp.X = outMinStartP.X - 100
                Else
                    bp.X = outMinStartP.X - 20

                End If
            End If

            lines.Add(bp)
            Dim defManeY As Integer = -50
            If defOffsetX < 0 Then
                defManeY = defManeY * -1
            End If
            If Abs(bp.X - defBendX) <= 10 Then

                Dim defManeY_Y As Double = bp.Y - (bp.Y - ep.Y) / 2
                drawWiringU1U2Text(New Point(bp.X + defManeY, defManeY_Y), New Point(bp.X, defManeY_Y))
            Else
                drawWiringU1U2Text(New Point(bp.X + defManeY, bp.Y), bp)
            End If
            ' When the final side matches process2, a detour is added. The route moves 200 toward
            ' smaller Y or 100 toward larger Y, following DefCurveY's sign, then crosses to 20
            ' beyond the box's opposite edge. With DefCurveY 0 the Y is unchanged.
            If DefNegaManeBend = process2 Then


                If DefCurveY < 0 Then
                    bp.Y -= 200
                ElseIf DefCurveY > 0 Then
                    bp.Y += 100
                End If

                lines.Add(bp)
                If DefNegaManeBend Then
                    bp.X = outMinStartP.X - 20
                Else
                    bp.X = outMinEndP.X + 20
                End If
                lines.Add(bp)
            End If

            ' The approach runs at ep.Y - 120 (four steps of 30) and then goes across to ep.X.
            ' isVerticalBendPos is never set in this block, so the mark is Horizontal.
            bp.Y = ep.Y - defOffsetY * 4

            lines.Add(bp)
            If bendPos Is Nothing Then
                bendPos = New Point(bp.X - (bp.X - ep.X) / 2, bp.Y)
            End If

            bp.X = ep.X
            lines.Add(bp)

            If bendPos IsNot Nothing Then
                Dim bendType As LineMarkType = LineMarkType.Horizontal
                If isVerticalBendPos Then
                    bendType = LineMarkType.Vertical
                End If
                createLineMark(bendPos.Value, lineMarks, bendType)
            End If

            ' Here a non-VRF line ends at ep.Y - 150 rather than at ep.
            If IsVRF Then
                bp.Y = rootList(Tindex + 1).Pin.ToPoint.Y
            Else
                bp.Y -= defOffsetY
            End If

            lines.Add(bp)
            processedSdoList.Add(rootList(Tindex))
            result.Add(lines)

        End If

        ' With riserOneSideAble set, an extra line to riserOneSidePoint is stored in
        ' riserOneSideLinePos, not in the returned result.
        If riserOneSideAble Then

            Dim riserOneSideList As New List(Of Point)
            For riserLineCount = 0 To result.Count - 1
                riserOneSideList.AddRange(result(riserLineCount))
            Next

            ' Distinct drops repeated points, such as a pair's end shared with the next pair's
            ' start; candidate corners are indexed in this merged order.
            Dim permitRiserOneSideList = riserOneSideList.Distinct
            Dim startBenPointX As Double = -1
            Dim startBendPointLineCount = -1
            ' A candidate must join its previous and next points by horizontal or vertical
            ' segments, and so must the next point and its follower. The first and last points are
            ' never candidates.
            For pointCount = 1 To permitRiserOneSideList.Count - 2
                If permitRiserOneSideList(pointCount).X <> permitRiserOneSideList(pointCount - 1).X AndAlso
                                    permitRiserOneSideList(pointCount).Y <> permitRiserOneSideList(pointCount - 1).Y Then
                    Continue For
                End If
                If permitRiserOneSideList(pointCount).X <> permitRiserOneSideList(pointCount + 1).X AndAlso
                                    permitRiserOneSideList(pointCount).Y <> permitRiserOneSideList(pointCount + 1).Y Then
                    Continue For
                End If
                If pointCount + 2 < permitRiserOneSideList.Count Then
                    If permitRiserOneSideList(pointCount + 1).X <> permitRiserOneSideList(pointCount + 2).X AndAlso
                                    permitRiserOneSideList(pointCount + 1).Y <> permitRiserOneSideList(pointCount + 2).Y Then
                        Continue For
                    End If
                End If
                ' Squared distance is enough for ranking. startBenPointX holds the best distance
                ' so far, with -1 meaning none yet. A candidate is taken only if IsCrossLineList
                ' finds no crossing between its straight link to the riser point and the existing
                ' segments.
                Dim distance =
                     (riserOneSidePoint.X - permitRiserOneSideList(pointCount).X) ^ 2 + (riserOneSidePoint.Y - permitRiserOneSideList(pointCount).Y) ^ 2
                If (startBenPointX < 0 OrElse startBenPointX > distance) AndAlso Not IsCrossLineList(riserOneSidePoint.ToPoint, permitRiserOneSideList(pointCount), riserOneSideList) Then
                    startBenPointX = distance
                    startBendPointLineCount = pointCount
                End If
            Next


            ' With no usable corner the result is returned as is and no riser line is made.
            If startBendPointLineCount < 0 Then Return result
            Dim riserOneSideLine As New List(Of Point)
            Dim TempRiserOneSideObj = permitRiserOneSideList(startBendPointLineCount)
            Dim TempRiserOneSidePoint = riserOneSidePoint.ToPoint
            riserOneSideLine.Add(TempRiserOneSideObj)

            Dim riserOneSideBend As Nullable(Of Point) = Nothing
            Dim isRiserOneSideBendVertical = False
            Dim riserOnesideLineCurveY = -50

            ' The text offset is +50 when the riser point lies right of the corner and -50
            ' otherwise.
            If TempRiserOneSideObj.X - TempRiserOneSidePoint.X < 0 Then

                riserOnesideLineCurveY = riserOnesideLineCurveY * -1
            End If


            ' If a horizontal run at the corner's Y would cross existing lines, the line first
            ' steps 30 toward the riser point's Y.
            Dim riserTestPoint = New Point(riserOneSidePoint.X, permitRiserOneSideList(startBendPointLineCount).Y)
            If IsCrossLineList(TempRiserOneSideObj, riserTestPoint, riserOneSideList) Then
                If riserOneSidePoint.Y > TempRiserOneSideObj.Y Then
                    TempRiserOneSideObj.Y = TempRiserOneSideObj.Y + 30
                Else
                    TempRiserOneSideObj.Y = TempRiserOneSideObj.Y - 30
                End If
                riserOneSideLine.Add(TempRiserOneSideObj)

            End If
            ' The next leg runs horizontally to the riser X, and its midpoint becomes the
            ' Horizontal bend mark.
            TempRiserOneSidePoint = TempRiserOneSideObj
            TempRiserOneSideObj.X = riserOneSidePoint.X

            riserOneSideLine.Add(TempRiserOneSideObj)

            riserOneSideBend = New Point(TempRiserOneSidePoint.X - (TempRiserOneSidePoint.X - TempRiserOneSideObj.X) / 2, TempRiserOneSidePoint.Y)
            ' The final leg is vertical, down or up to the riser point's Y.
            TempRiserOneSidePoint = TempRiserOneSideObj
            TempRiserOneSideObj.Y = riserOneSidePoint.Y

            riserOneSideLine.Add(TempRiserOneSideObj)

            ' Both points share the riser X here, so the difference is 0 and the text goes at the
            ' midpoint of the final vertical leg.
            If Abs(TempRiserOneSideObj.X - TempRiserOneSidePoint.X) <= 10 Then


                Dim riserOneSideManeY_Y As Double = TempRiserOneSidePoint.Y - (TempRiserOneSidePoint.Y - TempRiserOneSideObj.Y) / 2
                drawWiringU1U2Text(New Point(TempRiserOneSidePoint.X + riserOnesideLineCurveY, riserOneSideManeY_Y), New Point(TempRiserOneSidePoint.X, riserOneSideManeY_Y))
            Else
                drawWiringU1U2Text(New Point(TempRiserOneSidePoint.X + riserOnesideLineCurveY, TempRiserOneSidePoint.Y), TempRiserOneSidePoint)
            End If

            If riserOneSideBend IsNot Nothing Then
                Dim bendType As LineMarkType = LineMarkType.Horizontal
                If isRiserOneSideBendVertical Then
                    bendType = LineMarkType.Vertical
                End If
                createLineMark(riserOneSideBend.Value, lineMarks, bendType)
            End If
            riserOneSideLinePos.Add(riserOneSideLine)

        End If

        Return result
    End Function
#End Region

End Class
