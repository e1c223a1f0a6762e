' Draws automatic tubing from one start shape to a set of end shapes laid out in rows, grouping
' small indoor units under multi-port flow selectors and sending the rest through single flow
' selectors. The function first indexes the end shapes by row Y and by X, then runs layout checks
' that each show a localized message and return False before the canvas is touched. Only after
' every check passes does it clear existing tubing, derive left and right return bounds from the
' class's indoor and outdoor range rectangles and the outdoor position pattern, and draw a trunk
' from the start pin. Rows are then processed from the largest Y to the smallest, each getting a
' horizontal branch line, with state carried between rows when consecutive rows share one line.
' Shapes piped straight to a branch line are collected and handed to SetSingleFlowSelector in one
' call at the end.
Imports System.Windows.Forms
Imports Belnedex.DrawingObjects
Imports MultiLanguageUtility
Imports VALVIRIO.SystemDrawing.Model.GlobalModule

Partial Public Class AutoTubing

#Region "クラス変数"

    'チューブステムシステムクラス

#End Region

    '室外機配置

    '折返し変数

    'マルチポート用に使用している室内機やマルチポートの最大容量説

#Region "3FS in parallel"

    ''' <summary>
    ''' 自動チューブ
    ''' </summary>
    ''' <param name="startShape"></param>
    ''' <param name="endShapeList"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function BasicAutoTubing_3Way_Branch(ByVal startShape As SdoImageShape, ByVal endShapeList As List(Of SdoImageShape)) As Boolean
        ' Stays False on every early exit; only a completed drawing pass sets it to True, so
        ' callers can tell a rejected layout from a drawn one.
        Dim res As Boolean = False
        Dim msg As String = ""

        '終点リストに含まれる被修正機器の座標リストを作成
        Dim yList As New List(Of Double)
        ' Row index: each distinct end Y maps to that row's shapes ordered by ascending X. Two end
        ' shapes with the same Y and X would make the inner Add throw.
        Dim yDic As New SortedDictionary(Of Double, SortedDictionary(Of Double, SdoImageShape))
        ' Per row, True means every end shape in that row is a Riser; any other end shape at that
        ' Y flips it to False. The spacing check below looks only at the False rows.
        Dim endShapeRxDic As New Dictionary(Of Double, Boolean)
        ' Distinct Y values of indoor-unit end shapes, used only for the clearance check against
        ' the canvas edge.
        Dim iuYList As New List(Of Double)
        For Each endShape In endShapeList  '終点を走査
            If yList.Contains(endShape.Pin.Y) = False Then  '終点の高さカウントリストに座標がない場合
                yList.Add(endShape.Pin.Y)   '終点の高さをリストに追加
                endShapeRxDic.Add(endShape.Pin.Y, True)     '室内機を含む場合、ここでFalseに更新されるので分岐チューブをベースにした配管を行う
            End If
            If TypeOf endShape.Tag Is IndoorUnit AndAlso iuYList.Contains(endShape.Pin.Y) = False Then   '室内機の座標が室内機の座標リストになかったら
                iuYList.Add(endShape.Pin.Y)
            End If
            If TypeOf endShape.Tag Is Riser = False Then    'ライザー以外は既存配管優先
                endShapeRxDic(endShape.Pin.Y) = False
            End If
        Next
        ' Sort then Reverse gives descending Y, so yList(0) is the largest Y and the last entry
        ' the smallest; every row loop below walks in that order, while yDic itself iterates its
        ' keys ascending.
        yList.Sort()    '昇順
        yList.Reverse()   '降順
        For Each y In yList
            Dim xDic As New SortedDictionary(Of Double, SdoImageShape)
            For Each endShape In endShapeList
                If y = endShape.Pin.Y Then
                    xDic.Add(endShape.Pin.X, endShape)
                End If
            Next
            yDic.Add(y, xDic)
        Next

        '屋外折返情報として分岐用屋外を使う
        Dim outdoorUnitIsAvailableBranchMultiLine As Boolean = False
        ' Besides returning the outdoor position key, this call is given the multi-line flag; that
        ' flag is tested afterwards to enable the start-height conflict check and the start
        ' connector adjustment.
        Dim topPositionKey As OutdoorUnitPositionKeys = CheckTubingPattern(True, outdoorUnitIsAvailableBranchMultiLine, True)

        '-----------------------------------------------------------------------------
        '始点が高さ一段目、つまり屋外高さと同じ高さなら折返し不要と判定しフラグを立てる
        '-----------------------------------------------------------------------------
        '終点リストを走査し、その座標になんらかの被終点機器がある場合falseを返す
        For idx = 0 To yList.Count - 1
            ' Rejects the layout when the start pin's Y equals a row's Y plus 200 and its X falls
            ' between that row's leftmost and rightmost end shapes (First and Last of the
            ' ascending X dictionary). Example: a row at Y 800 spanning X 400 to 1600 with the
            ' start at (1000, 1000) fails.
            If outdoorUnitIsAvailableBranchMultiLine = True Then
                If startShape.Pin.IdenticalY(yList(idx) + 200) Then
                    Dim targetShape = yDic(yList(idx)).First
                    If targetShape.Value.Pin.X <= startShape.Pin.X Then
                        targetShape = yDic(yList(idx)).Last
                        If targetShape.Value.Pin.X >= startShape.Pin.X Then
                            msg = ResourceUtility.GetInstance().GetString("D0055M0006")
                            MessageBox.Show(msg, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                            Return res
                        End If
                    End If
                End If
            End If
        Next

        '配管できるy列があるかを判定する
        '２段目以降の進入可能高さ
        Dim idxNonTubing As Integer = 0
        ' Finds the first row, in descending Y, holding any non-riser end shape; if there is none
        ' the index stays 0 and the spacing loop below finds nothing to compare.
        For i = 0 To yList.Count - 1
            If endShapeRxDic(yList(i)) = False Then
                idxNonTubing = i
                Exit For
            End If
        Next
        '2段目以降空き段数をカウントする
        For i = idxNonTubing + 1 To yList.Count - 1
            If endShapeRxDic(yList(i)) = False Then
                ' Successive rows with non-riser ends must be at least 400 apart after rounding,
                ' each compared with the previous such row. Example: rows 1200 and 1000 differ by
                ' 200 and are rejected; rows 1200 and 800 differ by 400 and pass, with 800
                ' becoming the new reference.
                If ConvertValue.Round(yList(idxNonTubing), 0) - ConvertValue.Round(yList(i), 0) < 400 Then
                    msg = ResourceUtility.GetInstance().GetString("D0055M0007")
                    MessageBox.Show(msg, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Return res
                Else
                    idxNonTubing = i
                End If
            End If
        Next
        '室内機がある場合、屋外高さから二段目に室内機がなく、上から二段目に幹線がなかったらエラー
        If iuYList.Any AndAlso _ts.CanvasBlockCount_Y * 200 - ConvertValue.Round(iuYList.Max, 0) < 200 Then
            msg = ResourceUtility.GetInstance().GetString("D0055M0008")
            MessageBox.Show(msg, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return res
        End If

        '終点に終点被修正機器以外の既存配管・機器がある場合エラー
        For Each end1 In endShapeList
            Dim isRiser As Boolean = False
            ' isRiser ends up True for each end shape that is not a Riser, and that value is what
            ' TooNearStartAndEndShape receives; the message chosen depends on whether the start
            ' shape is a Riser.
            If TypeOf end1.Tag Is Riser = False Then    '終点がライザー以外の場合
                isRiser = True
            End If
            If TooNearStartAndEndShape(startShape, end1, isRiser) Then
                If TypeOf startShape.Tag Is Riser Then
                    msg = ResourceUtility.GetInstance().GetString("D0055M0026")
                Else
                    msg = ResourceUtility.GetInstance().GetString("D0055M0006")
                End If
                MessageBox.Show(msg, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Return res
            End If
        Next


        '終点にライザー以外の配管エリアがある場合エラー
        For Each rise In endShapeList
            If TypeOf rise.Tag Is Riser = True Then
                For Each tubing In endShapeList
                    If TypeOf tubing.Tag Is Riser = False Then
                        Dim tubingRect As SdoRectangle = GetDisableSetArea(tubing)
                        ' Disabled areas shorter than 400 are extended by 200 on their Top side
                        ' before the riser test, so a riser just past a short area still counts as
                        ' inside.
                        If tubingRect.Height < 400 Then
                            tubingRect.Top += 200
                        End If
                        ' Inclusive test with Bottom as the smaller Y bound and Top as the larger;
                        ' any riser end inside any non-riser end's area aborts with the riser
                        ' message.
                        If rise.Pin.X >= tubingRect.Left AndAlso rise.Pin.X <= tubingRect.Right AndAlso rise.Pin.Y >= tubingRect.Bottom AndAlso rise.Pin.Y <= tubingRect.Top Then
                            msg = ResourceUtility.GetInstance().GetString("D0055M0026")
                            MessageBox.Show(msg, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                            Return res
                        End If
                    End If
                Next
            End If
        Next


        'fsの個数を集計する
        Dim multiFsBranchCounts As New List(Of Integer)
        ' Collects the distinct branch counts of visible multi flow selectors that apply to this
        ' system, where an empty DivisionKeys list means the selector applies to every division.
        For Each fs In FixedDatas.FlowSelectors
            If fs.HideFlag = False AndAlso fs.IsMulti = True Then
                '多枝指定fsの場合
                If fs.DivisionKeys.Count = 0 OrElse fs.DivisionKeys.Contains(_ts.SystemDivisionKey) Then
                    If multiFsBranchCounts.Contains(fs.BranchCount) = False Then
                        multiFsBranchCounts.Add(fs.BranchCount)
                    End If
                End If
            End If
        Next

        '多枝指定fsが選択できない場合は配管前に終了する
        If multiFsBranchCounts.Count = 0 AndAlso (_ts.UseFsUnit = UseFsUnits.Auto OrElse _ts.UseFsUnit = UseFsUnits.Multiport_UVseries OrElse _ts.UseFsUnit = UseFsUnits.Multiport_Useries) Then
            For Each candidateShape In endShapeList
                Dim candidateIU As IndoorUnit = TryCast(candidateShape.Tag, IndoorUnit)
                If Not candidateIU Is Nothing AndAlso (candidateIU.Master(False).CapacityCode < _maxCapacityCode6Port OrElse
                    candidateIU.Master(False).CapacityCode < _maxCapacityCode4Port OrElse
                    candidateIU.Master(False).CapacityCode < _maxCapacityCode8Port OrElse
                    candidateIU.Master(False).CapacityCode < _maxCapacityCode12Port) Then
                    MessageBox.Show("Not found selectable multi-FS.")
                    Return res
                End If
            Next
        End If

        'キャンバスクリア
        _ts.ClearTubingObjects(False)

        '終端折り返し位置を決定
        Dim rightPoint As Double = _iuRangeRect.Right

        If outdoorUnitIsAvailableBranchMultiLine = True Then
            rightPoint = Math.Max(rightPoint, _ouRangeRect.Right)
        End If
        ' Whatever the flag, the right bound ends up as the larger of the indoor and outdoor range
        ' Right values before the pattern offsets are applied.
        rightPoint = Math.Max(rightPoint, _ouRangeRect.Right)
        Dim leftPoint As Double = _iuRangeRect.Left

        'パターン別の屋外折返し計算
        Select Case topPositionKey
            ' Each pattern widens the bounds: right by _returnOffset10 in all listed cases, left
            ' by _returnOffset6 for these top positions and by _returnOffset5 for the rest; keys
            ' not listed keep the unwidened bounds.
            Case OutdoorUnitPositionKeys.上外左外,
                OutdoorUnitPositionKeys.上外左端,
                OutdoorUnitPositionKeys.上外左内,
                OutdoorUnitPositionKeys.上外右内,
                OutdoorUnitPositionKeys.上外右端,
                OutdoorUnitPositionKeys.上外右外,
                OutdoorUnitPositionKeys.上端左外,
                OutdoorUnitPositionKeys.上端左端,
                OutdoorUnitPositionKeys.上端左内,
                OutdoorUnitPositionKeys.上端右内,
                OutdoorUnitPositionKeys.上端右端
                '折り返し位置を室外群管の右外端とする
                rightPoint += _returnOffset10
                leftPoint -= _returnOffset6
            Case OutdoorUnitPositionKeys.内側左外,
                OutdoorUnitPositionKeys.内側左端,
                OutdoorUnitPositionKeys.内側左内,
                OutdoorUnitPositionKeys.内側右内,
                OutdoorUnitPositionKeys.内側右端,
                OutdoorUnitPositionKeys.下端左外,
                OutdoorUnitPositionKeys.下端左端,
                OutdoorUnitPositionKeys.下端左内,
                OutdoorUnitPositionKeys.下端右内,
                OutdoorUnitPositionKeys.下端右端,
                OutdoorUnitPositionKeys.下端右外,
                OutdoorUnitPositionKeys.下外左外,
                OutdoorUnitPositionKeys.下外左端,
                OutdoorUnitPositionKeys.下外左内,
                OutdoorUnitPositionKeys.下外右内,
                OutdoorUnitPositionKeys.下外右端,
                OutdoorUnitPositionKeys.下外右外

                rightPoint += _returnOffset10

                leftPoint -= _returnOffset5
            ' For these two positions the right bound comes from the outdoor range alone, and
            ' forcing the flag on also enables the start connector adjustment below.
            Case OutdoorUnitPositionKeys.上端右外,
                 OutdoorUnitPositionKeys.内側右外
                rightPoint = _ouRangeRect.Right + _returnOffset10
                leftPoint -= _returnOffset5
                outdoorUnitIsAvailableBranchMultiLine = True
        End Select

        ' Both bounds are clamped to stay _returnOffset3 inside the canvas width of
        ' CanvasBlockCount_X * 200.
        rightPoint = Math.Min(rightPoint, _ts.CanvasBlockCount_X * 200 - _returnOffset3)
        leftPoint = Math.Max(leftPoint, _returnOffset3)

        ' canvasBottom is the largest Y on the canvas; branch-line Y values are capped at
        ' canvasBottom - _branchWidth.
        Dim canvasBottom As Double = _ts.CanvasBlockCount_Y * 200

        Dim yDivisions As New List(Of Integer)
        Dim leftmostShape As SdoImageShape = Nothing
        Dim rightmostShape As SdoImageShape = Nothing
        Dim leftmostEndShape As SdoImageShape = Nothing
        Dim rightmostEndShape As SdoImageShape = Nothing
        ' Records the lowest- and highest-X end shapes on the first row (largest Y) and on the
        ' last row (smallest Y) of yList; with a single row the same shapes fill both pairs.
        For Each startsmaprt In endShapeList
            If startsmaprt.Pin.Y = yList(0) Then
                If rightmostShape Is Nothing Then
                    rightmostShape = startsmaprt
                Else
                    If startsmaprt.Pin.X > rightmostShape.Pin.X Then
                        rightmostShape = startsmaprt
                    End If
                End If

                If leftmostShape Is Nothing Then
                    leftmostShape = startsmaprt
                Else
                    If startsmaprt.Pin.X < leftmostShape.Pin.X Then
                        leftmostShape = startsmaprt
                    End If
                End If
            End If
            If startsmaprt.Pin.Y = yList(yList.Count - 1) Then
                If rightmostEndShape Is Nothing Then
                    rightmostEndShape = startsmaprt
                Else
                    If startsmaprt.Pin.X > rightmostEndShape.Pin.X Then
                        rightmostEndShape = startsmaprt
                    End If
                End If
                If leftmostEndShape Is Nothing Then
                    leftmostEndShape = startsmaprt
                Else
                    If startsmaprt.Pin.X < leftmostEndShape.Pin.X Then
                        leftmostEndShape = startsmaprt
                    End If
                End If
            End If
        Next

        Dim branchHorizonalLineIsTube As Boolean = False


        ' startConnector begins at the start pin and is moved only in Y, so the segment drawn from
        ' the pin to it is vertical.
        Dim startConnector As New SdoPoint(startShape.Pin)

        If outdoorUnitIsAvailableBranchMultiLine = True Then
            'topMarginやbottomMarginを埋める列が必要なので、始点と終点の間の列をすべて走査する。
            If yList.Contains(startConnector.Y) = False Then
                ' When the start pin is not on an end row and its rounded Y is at most the indoor
                ' range Top, rows with smaller Y are scanned for a shape sharing the start pin's
                ' X; a hit sets branchHorizonalLineIsTube and the connector keeps the start Y.
                If startShape.Pin.ToRoundY <= _iuRangeRect.Top Then
                    For Each aboveY In yList
                        If aboveY < startConnector.Y Then
                            For Each keyvalue In yDic(aboveY)
                                If keyvalue.Value.Pin.IdenticalX(startShape.Pin.X) Then
                                    branchHorizonalLineIsTube = True
                                    Exit For
                                End If
                            Next
                        End If
                        If branchHorizonalLineIsTube Then
                            Exit For
                        End If
                    Next
                End If

                '始点と終点の間にy列が存在しない場合は配管可能な最も近い上段に移動
                If branchHorizonalLineIsTube = False Then
                    ' Steps the connector Y by -200 until it lands on an end row; once it leaves
                    ' the range between the last and first rows it snaps back to the start Y.
                    ' Example: start 1200 with rows 1000 and 800 stops at 1000; start 1100 passes
                    ' 900, reaches 700 below 800, and snaps back to 1100.
                    Do Until yList.Contains(startConnector.Y)
                        startConnector.Y -= 200
                        If yList(yList.Count - 1) > startConnector.Y OrElse yList(0) < startConnector.Y Then
                            startConnector.Y = startShape.Pin.Y
                            Exit Do
                        End If
                    Loop
                End If
            End If
        End If

        ' Moves the connector 70 toward smaller Y from whichever height was chosen above; the
        ' trunk's horizontal run and its recorded division use this offset height.
        startConnector.Y -= 70

        ConnectVertices(startShape.Pin, startConnector)

        Dim branchConnector As New SdoPoint

        ' Only the 上外左外 pattern keeps the branch connector at the start connector's X; every other
        ' pattern moves it to _returnOffset6 left of the indoor range. X is clamped at 0 either
        ' way.
        If topPositionKey = OutdoorUnitPositionKeys.上外左外 Then
            branchConnector = startConnector
            branchConnector.X = Math.Max(branchConnector.X, 0)
        Else
            branchConnector = New SdoPoint(_iuRangeRect.Left - _returnOffset6, startConnector.Y)
            branchConnector.X = Math.Max(branchConnector.X, 0)
        End If

        ConnectVertices(startConnector, branchConnector)
        ' yDivisions holds the rounded Y of each horizontal run drawn; the bottom-row step uses it
        ' to decide which heights the final vertical trunk must span.
        yDivisions.Add(CInt(branchConnector.Y))

        ' Every row's branch line is drawn from this X; its Y here is only a candidate end of the
        ' final vertical trunk, capped like the branch lines.
        Dim branchHorizonalLineStartPoint As New SdoPoint(branchConnector.X, _iuRangeRect.Top + 200)
        branchHorizonalLineStartPoint.Y = Math.Min(branchHorizonalLineStartPoint.Y, canvasBottom - _branchWidth)

        Dim branchHorizonalLineEndPoint As New SdoPoint(branchHorizonalLineStartPoint)
        ' Indoor units piped straight to a branch line rather than into a multi selector; they get
        ' single flow selectors after all rows are drawn.
        Dim fsShapeList As New List(Of SdoImageShape)

        ' roopCount is the 200-unit row index of the branch line being built; rows that share a
        ' line skip the reset at the loop end, so it is not refreshed for them.
        Dim roopCount As Integer = 0
        Dim existBranchVerticalLineOnCanvasColumnFlag As Boolean = True

        ' Largest X reached by branch lines across rows that share one line; -1000 means no row
        ' has contributed yet.
        Dim before3FsBranchLinePosition As New SdoPoint(-1000, 0)
        Dim branchVerticalLineExistsLeftFlag As Boolean = False
        ' Row index of the current row when it holds any indoor unit, or -1 when it holds none; it
        ' selects which branch of the sharing test below applies.
        Dim rightwardYnumber As Integer = -1

        For i As Integer = 0 To yList.Count - 1

            Dim aboveY As Double = yList(i)
            Dim bottomY As Double = yList(yList.Count - 1)
            Dim isBottom As Boolean = bottomY.Equals(aboveY)
            Dim branchPoints As New SortedList(Of Double, IndoorUnit)

            ' Y \ 200 gives the row index, for example 1100 \ 200 = 5; clearing the flag makes a
            ' row reached through Continue For keep the earlier index.
            If existBranchVerticalLineOnCanvasColumnFlag Then
                '右枝縦線が無くても上下端が配管開始ならradをセット
                roopCount = aboveY \ 200
                existBranchVerticalLineOnCanvasColumnFlag = False
            End If

            ' Applies once, at the first row with Y smaller than the rounded start Y: the next
            ' branch line is placed _returnOffset10 + _branchWidth below the start pin's Y, at X
            ' leftPoint; the intermediate points only carry coordinates and nothing is drawn here.
            If branchHorizonalLineIsTube Then
                If aboveY < startShape.Pin.ToRoundY Then
                    Dim branchPoint As New SdoPoint(rightPoint, branchHorizonalLineEndPoint.Y)
                    Dim branchPoint2 As New SdoPoint(branchPoint.X, startShape.Pin.Y - _returnOffset10)
                    Dim branchPoint3 As New SdoPoint(leftPoint, branchPoint2.Y)
                    branchHorizonalLineEndPoint = New SdoPoint(branchPoint3.X, branchPoint3.Y - _branchWidth)
                    branchHorizonalLineIsTube = False
                End If
            End If

            Dim branchHorizonalLineY As Double = branchHorizonalLineEndPoint.Y
            ' Caps the row's branch line so it stays _branchWidth inside the canvas's largest Y.
            branchHorizonalLineY = Math.Min(branchHorizonalLineY, canvasBottom - _branchWidth)

            '右枝縦線用横線の高さ
            Dim connectHorizonalLineY As Double = aboveY - _returnOffset10

            'この段に室内機があればその座標を更新する
            '終点に到達するまで(つまり相手がfs)ならvertical使用
            '１．5SDO tagがfsならNothing判定

            Dim thisRowIuLastPoint As New SdoPoint

            '4FS_1FSの場合のみ変換可能
            'その他は4SDO or 6SDO or 8SDO で処理
            Dim isLast3ForPorts As Boolean = False
            '上のmultiBranchが4ポートだけしかない場合とは、
            ' 「4はtrue, 8がfalse」

            '3FS_1FS
            If multiFsBranchCounts.Contains(4) AndAlso multiFsBranchCounts.Contains(8) = False AndAlso yDic(aboveY).Count > (4 * 2 - 1) Then

                '3SDO+（（xの始点）or 1FS）入れ先判断 ＊書換を行う場合はすべてここにその分記述する
                Dim uiCount As Integer = 0
                ' Only when 4-port selectors exist without 8-port ones and the row has at least 8
                ' shapes: counts indoor units from the left until the first that cannot use a
                ' multi selector (non-multi mode, or capacity at or above both the 6- and 4-port
                ' limits). Exactly 8 makes isLast3ForPorts True, which closes groups at 4 units.
                For Each ftxp In yDic(aboveY)
                    Dim xIU As IndoorUnit = TryCast(ftxp.Value.Tag, IndoorUnit)
                    If Not xIU Is Nothing Then
                        If _ts.UseFsUnit <> UseFsUnits.Auto AndAlso _ts.UseFsUnit <> UseFsUnits.Multiport_UVseries AndAlso _ts.UseFsUnit <> UseFsUnits.Multiport_Useries OrElse
                            (xIU.Master(False).CapacityCode >= _maxCapacityCode6Port AndAlso
                            xIU.Master(False).CapacityCode >= _maxCapacityCode4Port) Then
                            Exit For
                        Else
                            uiCount += 1
                        End If
                    End If
                Next

                isLast3ForPorts = uiCount = 8

            End If
            'ここまで

            For Each xkval In yDic(aboveY)
                Dim endessDirectSdo As Boolean = False      '4SDO入れる（最初と最後）
                Dim xIU As IndoorUnit = TryCast(xkval.Value.Tag, IndoorUnit)
                ' A unit joins a multi-selector group only in the multi-port modes and when its
                ' capacity code is below at least one of the four port limits; any indoor unit,
                ' grouped or not, records the row's index in rightwardYnumber.
                If Not xIU Is Nothing Then
                    '4_1m種別
                    If _ts.UseFsUnit = UseFsUnits.Auto OrElse _ts.UseFsUnit = UseFsUnits.Multiport_UVseries OrElse _ts.UseFsUnit = UseFsUnits.Multiport_Useries Then
                        '4,6,8,12に収まるならtrue
                        If xIU.Master(False).CapacityCode < _maxCapacityCode6Port OrElse
                        xIU.Master(False).CapacityCode < _maxCapacityCode4Port OrElse
                        xIU.Master(False).CapacityCode < _maxCapacityCode8Port OrElse
                        xIU.Master(False).CapacityCode < _maxCapacityCode12Port Then endessDirectSdo = True
                    End If
                    'y列右枝縦線が作られるX座標を更新
                    rightwardYnumber = aboveY \ 200
                End If

                '4,6に収まる場合はif_sdoにも入れる
                If endessDirectSdo Then
                    ' branchPoints keeps grouped units sorted by X; keys cannot clash because X is
                    ' unique within a row and the list is cleared after each group is placed.
                    branchPoints.Add(xkval.Key, xIU)
                End If
                'だけどインタバル呼応候補が4の場合だけなら本部判定はしない
                Dim isLast As Boolean = False
                If endessDirectSdo Then
                    ' A group closes at the row's last shape, at 4 units when isLast3ForPorts
                    ' holds, or when it reaches the largest available branch count. Example:
                    ' counts {4, 8} and a row of 10 small units close one group at 8 and another
                    ' of 2 at the row end.
                    isLast = xkval.Equals(yDic(aboveY).Last) OrElse
                        ((isLast3ForPorts) AndAlso branchPoints.Count = 4) OrElse
                        branchPoints.Count = multiFsBranchCounts.Max
                Else
                    '室内機範囲の右端座標
                    Dim xDirection As New SdoPoint(xkval.Value.Pin.X, branchHorizonalLineY)
                    ' Shapes that are not grouped get a straight vertical tube from their pin to
                    ' the branch line, and the branch line's end and this row's last point move to
                    ' their X.
                    ConnectVertices(xkval.Value.Pin, New SdoPoint(xkval.Value.Pin.X, branchHorizonalLineY))
                    '4_1m入れるSDOは不要
                    If Not xIU Is Nothing Then
                        fsShapeList.Add(xkval.Value)
                    End If
                    '右枝線横線の左右座標を作る
                    branchHorizonalLineEndPoint = New SdoPoint(xkval.Value.Pin.X, branchHorizonalLineY)


                    thisRowIuLastPoint = New SdoPoint(xkval.Value.Pin.X, branchHorizonalLineY)

                    ' A pending group to the left of this shape is closed now, so its selector is
                    ' placed before the next group starts collecting.
                    If branchPoints.Count > 0 Then
                        '枝セット前の２段目だったらバックアップを取る
                        isLast = True
                        '右枝縦線の高さはアップデート済みのはず
                    End If
                End If

                If isLast Then
                    '４SDOの分岐fsを作る

                    '分岐ポイントをセットする3FS
                    Dim branchBlock As FlowSelector = Nothing
                    Dim branchBlockShape As SdoImageShape = Nothing
                    ' Chooses the smallest available port size that holds the group; the selector
                    ' goes at Y aboveY + 200, offset from the first unit's X by 0, _returnOffset3,
                    ' _branchWidth or _returnOffset6 by size. If no size fits, branchBlock stays
                    ' Nothing and nothing is drawn for the group.
                    If branchPoints.Count <= 4 AndAlso multiFsBranchCounts.Contains(4) Then
                        'FSを設置
                        Dim firstIU As KeyValuePair(Of Double, IndoorUnit) = branchPoints.First
                        Dim branchBlockPoint As New SdoPoint(firstIU.Key, aboveY + 200)
                        SetFlowSelector(branchBlockPoint, branchBlock, branchBlockShape, _ts.UseFsUnit, FsPortCounts.Multi4Port, True)
                    ElseIf branchPoints.Count <= 6 AndAlso multiFsBranchCounts.Contains(6) Then
                        'FSを設置
                        Dim firstIU As KeyValuePair(Of Double, IndoorUnit) = branchPoints.First
                        Dim branchBlockPoint As New SdoPoint(firstIU.Key + _returnOffset3, aboveY + 200)
                        SetFlowSelector(branchBlockPoint, branchBlock, branchBlockShape, _ts.UseFsUnit, FsPortCounts.Multi6Port, True)
                    ElseIf branchPoints.Count <= 8 AndAlso multiFsBranchCounts.Contains(8) Then
                        'FSを設置
                        Dim firstIU As KeyValuePair(Of Double, IndoorUnit) = branchPoints.First
                        Dim branchBlockPoint As New SdoPoint(firstIU.Key + _branchWidth, aboveY + 200)
                        SetFlowSelector(branchBlockPoint, branchBlock, branchBlockShape, _ts.UseFsUnit, FsPortCounts.Multi8Port, True)
                    ElseIf branchPoints.Count <= 12 AndAlso multiFsBranchCounts.Contains(12) Then
                        'FSを設置
                        Dim firstIU As KeyValuePair(Of Double, IndoorUnit) = branchPoints.First
                        Dim branchBlockPoint As New SdoPoint(firstIU.Key + _returnOffset6, aboveY + 200)
                        SetFlowSelector(branchBlockPoint, branchBlock, branchBlockShape, _ts.UseFsUnit, FsPortCounts.Multi12Port, True)
                    End If

                    ' FlowSelectorAutoTubing_Vertical pipes the selector to its units; the
                    ' selector's first function point then gets a run of _returnOffset3 toward
                    ' smaller X and a vertical tube to the row's branch line, and the row's last
                    ' point moves there if that tube is further right.
                    If Not branchBlock Is Nothing Then
                        '室内機に分岐FSから管を引く
                        FlowSelectorAutoTubing_Vertical(branchBlock, branchPoints)

                        'branchBlock引き出し（3SDO、右枝縦線を使ったSDOv上にある）
                        Dim x00 As SdoPoint = branchBlockShape.FunctionPoints.First.Location.ToRoundPoint
                        Dim x01 As New SdoPoint(x00.X - _returnOffset3, x00.Y)
                        ConnectVertices(x00, x01)
                        ConnectVertices(x01, New SdoPoint(x01.X, branchHorizonalLineY))
                        '右枝縦線は君だ
                        If thisRowIuLastPoint.X < x01.X Then
                            '4-1m最右端あらず
                            thisRowIuLastPoint = New SdoPoint(x01.X, branchHorizonalLineY)
                        End If
                    End If
                    ' Clearing here lets the next small units in the row start a new group.
                    branchPoints.Clear()
                End If

            Next

            ' Keeps the largest last-point X over rows that share a branch line, so the shared
            ' line is drawn long enough for all of them.
            If before3FsBranchLinePosition.X < thisRowIuLastPoint.X Then
                before3FsBranchLinePosition.X = thisRowIuLastPoint.X
            End If

            '枝数補正
            If i < yList.Count - 1 Then
                ' Decides whether the next row reuses this row's branch line. Continue For skips
                ' both the drawing below and the state reset at the loop end, so rightwardYnumber,
                ' roopCount and the accumulated X carry into the next row; GoTo NOPNOP draws this
                ' row's line. The last row never takes this test.
                Dim targetKijunSyosu As Integer = yList(i + 1) \ 200
                If rightwardYnumber >= 0 Then
                    ' With indoor units on this row, the next row shares only if its index is
                    ' rightwardYnumber or one more. Example: this row at 1100 gives 5; a next row
                    ' at 1000 gives 5 and shares, one at 800 gives 4 and draws.
                    If targetKijunSyosu < rightwardYnumber OrElse targetKijunSyosu > rightwardYnumber + 1 Then
                        GoTo NOPNOP
                    Else
                        branchVerticalLineExistsLeftFlag = True
                        Continue For
                    End If
                Else
                    ' Without indoor units, the following rows are searched for an indoor unit,
                    ' stopping once a row's index is at most roopCount - 2.
                    Dim existIUDown As Boolean = False
                    For c = i + 1 To yList.Count - 1
                        Dim aboveY2 As Double = yList(c)
                        Dim uValue As Integer = aboveY2 \ 200
                        If roopCount - 2 >= uValue Then Exit For
                        For Each xkval In yDic(aboveY2)
                            If TypeOf xkval.Value.Tag Is IndoorUnit Then
                                existIUDown = True
                                Exit For
                            End If
                        Next
                    Next

                    If existIUDown Then
                        ' If one is found, the next row shares when its index is roopCount or
                        ' roopCount - 1.
                        If roopCount < targetKijunSyosu OrElse roopCount - 1 > targetKijunSyosu Then
                            GoTo NOPNOP
                        Else
                            branchVerticalLineExistsLeftFlag = True
                            Continue For
                        End If
                    Else
                        ' Both bounds are roopCount, so with no indoor unit found the next row
                        ' shares only on an equal index.
                        If roopCount >= targetKijunSyosu AndAlso roopCount <= targetKijunSyosu Then
                            branchVerticalLineExistsLeftFlag = True
                            Continue For
                        End If
                    End If
                End If
            End If
NOPNOP:
            ' The flag is set here only on the row after one or more rows took Continue For; this
            ' row draws the shared line using the accumulated X.
            If branchVerticalLineExistsLeftFlag Then
                '項目の値を更新
                thisRowIuLastPoint.X = before3FsBranchLinePosition.X
                ' When this row has indoor units roopCount takes its index; either way the next
                ' line's connecting height becomes roopCount * 200, for example 5 gives 1000,
                ' instead of aboveY - _returnOffset10.
                If rightwardYnumber >= 0 Then
                    '配管開始があれば左から2番目開始以外はすべて右枝縦線に沿って開始（ほぼ確実に含まれてる）
                    'vertical3SDO部分確定
                    roopCount = aboveY \ 200
                End If
                '枝縦線右横線を現在の分岐高さに更新
                connectHorizonalLineY = roopCount * 200
            End If

            ' The last row closes the layout: its branch line is drawn, then one vertical trunk at
            ' the branch connector's X spans the recorded heights.
            If isBottom Then
                '右枝縦線仕上げ
                '直近枝線の最右端から段の最右端へ書く白線
                ConnectVertices(New SdoPoint(branchHorizonalLineStartPoint.X, thisRowIuLastPoint.Y), thisRowIuLastPoint)
                yDivisions.Add(CInt(thisRowIuLastPoint.Y))
                '左枝縦線セットのくだり

                '両端がy分割数に含まれる場合のtubing検知
                Dim leftEndY As New SortedDictionary(Of Double, SdoPoint)
                ' Trunk end candidates are the branch connector's Y plus the branch-line start and
                ' this row's end Y when their rounded values are in yDivisions; the sorted keys
                ' give up from the smallest Y and down from the largest.
                leftEndY.Add(branchConnector.Y, branchConnector)
                If Not leftEndY.ContainsKey(branchHorizonalLineStartPoint.Y) AndAlso yDivisions.Contains(CInt(branchHorizonalLineStartPoint.Y)) Then
                    leftEndY.Add(branchHorizonalLineStartPoint.Y, branchHorizonalLineStartPoint)
                End If
                If Not leftEndY.ContainsKey(thisRowIuLastPoint.Y) AndAlso yDivisions.Contains(CInt(thisRowIuLastPoint.Y)) Then
                    leftEndY.Add(thisRowIuLastPoint.Y, thisRowIuLastPoint)
                End If

                Dim up As Double
                Dim down As Double
                Dim z As Integer = 0
                For Each keyvalue In leftEndY
                    If z = 0 Then
                        '一番上
                        up = leftEndY(keyvalue.Key).Y
                    ElseIf leftEndY.Count - 1 = z Then
                        down = leftEndY(keyvalue.Key).Y
                    End If
                    z += 1
                Next
                ConnectVertices(New SdoPoint(branchConnector.X, up), New SdoPoint(branchConnector.X, down))
            Else
                ' For other rows, this row's branch line is drawn and the next line is set
                ' _branchWidth below connectHorizonalLineY at X leftPoint; the intermediate points
                ' only supply coordinates. Example: aboveY 1000 with no sharing puts the next line
                ' at 1000 - _returnOffset10 - _branchWidth.
                Dim branchPoint As New SdoPoint(rightPoint, branchHorizonalLineY)
                Dim connectPoint2 As New SdoPoint(branchPoint.X, connectHorizonalLineY)
                Dim branchPoint3 As New SdoPoint(leftPoint, connectPoint2.Y)
                Dim branchPoint4 As New SdoPoint(branchPoint3.X, branchPoint3.Y - _branchWidth)
                ConnectVertices(New SdoPoint(branchHorizonalLineStartPoint.X, thisRowIuLastPoint.Y), thisRowIuLastPoint)

                yDivisions.Add(CInt(thisRowIuLastPoint.Y))
                ' 配管ステムに最下部の横線の配管を下記で行う
                branchHorizonalLineEndPoint = branchPoint4
            End If

            'このrowで最後の分岐縦線は作成が済んでいるのでフラグをリセットする
            existBranchVerticalLineOnCanvasColumnFlag = True
            ' Resets the per-row state; rows that took Continue For never get here, which is how
            ' their values reach the next row.
            before3FsBranchLinePosition.X = -1000
            branchVerticalLineExistsLeftFlag = False
            rightwardYnumber = -1
        Next

        ' Every directly piped indoor unit from all rows goes to SetSingleFlowSelector in a single
        ' call.
        If fsShapeList.Count > 0 Then
            SetSingleFlowSelector(fsShapeList)
        End If

        ' Reached only after every row has been drawn; True tells the caller tubing was created.
        res = True
        Return res
    End Function

#End Region

End Class
