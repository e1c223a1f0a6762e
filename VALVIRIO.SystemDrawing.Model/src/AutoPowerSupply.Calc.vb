' Routes the power-supply wiring for one floor and returns it as a list of polylines. First it
' collects the lines from each root shape, from single-header flow selectors and from shutoff
' valves, and those callees also receive the ByRef pull-box list. The collected pull boxes are
' then sorted and each consecutive pair is joined. Any height change becomes a vertical run placed
' past the rightmost or leftmost unit of the rows spanned, and the side alternates after each run.
' While routing, multi-header flow selectors get pick points; the last step draws a short branch
' from each pick point to its selector, and the class member drawnFlowSelectorKeys keeps a
' selector from being drawn twice.
Imports System.Drawing
Imports Belnedex.DrawingObjects
Imports Belnedex.CadDrawing

Partial Public Class AutoPowerSupply
    Inherits AutoWiring

#Region "てりとりー外"
    ''' <summary>
    ''' 電源結線を作る
    ''' </summary>
    ''' <param name="floorkey">出力する階key</param>
    ''' <param name="layer">出力先レイヤ</param>
    ''' <param name="rootList">親機結線該当全要素リスト</param>
    ''' <param name="isDrawOption">オプション出力判定</param>
    ''' <param name="lineColor">出力色指定</param>
    ''' <param name="drawMode">出力モード（0:通常　1:系統図）</param>
    ''' <param name="pullBoxies">プルボックス情報</param>
    ''' <returns>結線座標リスト</returns>
    Private Function createPowerSupplyLines(
        ByVal floorkey As Integer,
        ByVal layer As GlobalModule.ReservedLayerKeys,
        ByVal rootList As List(Of SdoShape),
        ByVal isDrawOption As Boolean,
        ByVal lineColor As Color,
        ByVal drawMode As Integer,
        ByRef pullBoxies As List(Of System.Drawing.Point))  As List(Of List(Of Point))

        '出力する階key
        Dim iFloorkey As Integer = floorkey
        '結線座標保持リスト
        Dim points As New List(Of List(Of Point))         '戻り値
        '1つ目のソート済プルボックスの座標
        Dim pFirst As New Point(0, 0)
        '２つ目のソート済プルボックスの座標
        Dim pSecond As New Point(0, 0)
        '始点Ｙ座標（初期値）
        Dim pStart As New Point(0, 0)
        'トリガとして使用する座標
        Dim triggerPoint As New Point(-1, -1)

        'トリガ設定
        Dim outdoorList = _ts.OutdoorUnits.Where(Function(item) CType(item.Shape, SdoShape).Pin.Y <> 0)
        ' Only the first outdoor unit with a non-zero pin Y is used. Its Y is raised by 10 and its
        ' X is snapped up to the next 200 block, so X 430 becomes (2+1)*200 = 600, and X 400,
        ' already on a boundary, also becomes 600. The default (-1,-1) leaves the trigger check
        ' further down inert, since a right-hand run X is at least 290 there.
        If outdoorList.Any Then
            triggerPoint = CType(outdoorList.First.Shape, SdoShape).Pin.ToPoint
            triggerPoint.Y += 10
            triggerPoint.X = CInt((Math.Floor(triggerPoint.X / 200) + 1) * 200)
        End If

        ''x軸プラス固定とする
        Dim isPlus As Boolean = True
        '室外機canddccnt=1で個別では無い場合
        If _ts.IsJPmini_1fan Then
            Dim tOuMaster As FixedOutdoorUnit = _ts.GetSystemOuMaster
            If tOuMaster IsNot Nothing Then
                If tOuMaster.CapacityCode >= 3 Then
                End If
            End If
        End If

        ' With isDrawSystem set, element 0 of rootList is left out of the per-shape routing.
        Dim startIndex As Integer = 0
        If isDrawSystem Then startIndex = 1
        For idx = startIndex To rootList.Count - 1
            Dim Item As SdoShape = rootList(idx)
            ' Indoor units whose master division is uvLDI are drawn at once, each with its own
            ' local pull-box list, so their pull boxes never join the shared pullBoxies chain
            ' joined below. The supply icon is anchored at the first entry of that unit's list.
            If Item.Tag IsNot Nothing AndAlso TypeOf Item.Tag Is IndoorUnit AndAlso DirectCast(Item.Tag, IndoorUnit).MasterDivision.TypeEnum = General78Divisions.uvLDI Then
                Dim indoorPullBoxies As New List(Of System.Drawing.Point)
                Dim powerLines As New List(Of List(Of System.Drawing.Point))
                Dim powerLine = drawPowerSupplyLineIndoor(iFloorkey, layer, Item, indoorPullBoxies, points, isDrawOption, lineColor, drawMode)
                If powerLine IsNot Nothing AndAlso powerLine.Count <> 0 Then
                    'ラインをシートに描画する()
                    drawingPowerWiring(layer, New List(Of List(Of System.Drawing.Point))() From {powerLine}, lineColor, iFloorkey, Nothing, GlobalModule.InstDiagramViewOption.none, Nothing, False)
                    'アイコンをシートに描画する()
                    drawIndoorSupply(iFloorkey, layer, indoorPullBoxies(0), lineColor, drawMode, New List(Of SdoShape)() From {Item})
                End If
            ElseIf TypeOf Item.Tag IsNot Riser AndAlso TypeOf Item.Tag IsNot LeakDetectorIF AndAlso (Item.Tag Is Nothing OrElse Item.Tag.ToString <> "uvLDI") Then
                ' Every other shape except risers, leak detector interfaces and tags whose text is
                ' uvLDI adds its line to the result and is given the shared pullBoxies list that
                ' the pairing below consumes.
                points.Add(drawPowerSupplyLineIndoor(iFloorkey, layer, Item, pullBoxies, points, isDrawOption, lineColor, drawMode))
            End If
        Next

        'FlowSerectorのQバイディスタンス配列を持つ
        Dim q As IEnumerable(Of FlowSelector) = _ts.FlowSelectors.Where(
            Function(item)
                ' Only selectors with a master and a placed, non-zero pin X take part in the
                ' routing below.
                If item.Master IsNot Nothing AndAlso item.Shape.Pin.X <> 0 Then
                    Return True
                End If
                Return False
            End Function
            )
        '取得した配列より4S,MASTER/SLAVE個別のヘッダー、マルチヘッダーの処理分岐する
        If q.Any Then
            '4Series、MASTER/SLAVE
            Dim itemSelectors = q.Where(Function(item) item.Master.IsMulti = False AndAlso (item.Master.SeriesKey = 4 OrElse item.Master.SeriesKey = 1 OrElse item.Master.SeriesKey = 5))
            ' Non-multi selectors of series 4, 1 or 5 each get one vertical run. The key is
            ' registered before drawing so that a later call, or the multi-header pass, skips the
            ' same selector.
            For Each item In itemSelectors
                Dim maxY As Integer = 0
                If Not drawnFlowSelectorKeys.Contains(item.Shape.Key) Then
                    drawnFlowSelectorKeys.Add(item.Shape.Key)
                    ' The run's target Y starts as the highest root Y and becomes the lowest root
                    ' Y when the selector sits below that highest shape. With roots at Y 200, 600
                    ' and 1000 and a selector at 800, the target is 200.
                    maxY = CInt(rootList.Max(Function(it) it.Pin.Y))
                    If item.Shape.Pin.Y < maxY Then
                        Dim maxylist = rootList.Where(Function(it) it.Pin.Y > maxY AndAlso it.Pin.X = item.Shape.Pin.X).OrderByDescending(Function(it) it.Pin.Y)
                        If maxylist.Any Then
                            maxY = CInt(maxylist.First.Pin.Y)
                        Else
                            maxY = CInt(rootList.Min(Function(it) it.Pin.Y))
                        End If
                    End If
                    ' The callee is given pullBoxies, the same list that is sorted and paired
                    ' further down.
                    points.Add(drawPowerSupplyLine4seriesFS(layer, item.Shape, maxY, pullBoxies, lineColor))
                End If
            Next
        End If

        'マルチヘッダー
        Dim fsGroupList As New List(Of FlowSelector)()
        If q.Any Then
            ' Multi-header selectors not yet drawn are left for the pull-box routing, which
            ' assigns each of them a pick point.
            fsGroupList = q.Where(Function(item) item.Master.IsMulti AndAlso Not drawnFlowSelectorKeys.Contains(item.Key)).ToList
        End If
        'フローセレクタ位置情報リスト
        Dim pickPointDic = New Dictionary(Of FlowSelector, Point)
        ' cnt counts those whose shape key is already drawn, so fsGroupList.Count > cnt later
        ' means at least one multi-header selector still needs a branch.
        Dim cnt = 0
        For Each fs As FlowSelector In fsGroupList
            If drawnFlowSelectorKeys.Contains(fs.Shape.Key) Then cnt += 1
        Next

        ' Placed shutoff valves get the same vertical run and target-Y choice as single-header
        ' selectors, but they are not recorded in drawnFlowSelectorKeys.
        For Each SdoValve In _ts.ShutoffValves.Where(Function(item) CType(item.Shape, SdoShape).Pin.Y <> 0)
            Dim maxY As Integer = 0
            maxY = CInt(rootList.Max(Function(it) it.Pin.Y))
            If SdoValve.Shape.Pin.Y < maxY Then
                Dim maxylist = rootList.Where(Function(it) it.Pin.Y > maxY AndAlso it.Pin.X = SdoValve.Shape.Pin.X).OrderByDescending(Function(it) it.Pin.Y)
                If maxylist.Any Then
                    maxY = CInt(maxylist.First.Pin.Y)
                Else
                    maxY = CInt(rootList.Min(Function(it) it.Pin.Y))
                End If
            End If
            points.Add(drawPowerSupplyLine4seriesFS(layer, SdoValve.Shape, maxY, pullBoxies, lineColor))
        Next

        'プルボックスを一対のX座標に分類
        Dim pullBoxiesPairX = createSortedPullBoxies(pullBoxies)
        ' These MinValue sentinels remain when there are no pull boxes, so the row-end checks
        ' inside the pair loop cannot match.
        Dim minPullBoxY As Integer = Integer.MinValue
        Dim minPullBoxX As Integer = Integer.MinValue
        Dim maxPullBoxX As Integer = Integer.MinValue
        ' The smallest Y gives the lowest row of pull boxes. Its leftmost and rightmost X are the
        ' row ends tested when deciding which box to pass to removePullBox.
        If pullBoxiesPairX IsNot Nothing AndAlso pullBoxiesPairX.Count > 0 Then
            '最も袖口に近いY座標を取得
            minPullBoxY = pullBoxiesPairX.Min(Function(item) item.Y)
            '最も左側のプルボックスのX軸
            minPullBoxX = pullBoxiesPairX.Where(Function(item) item.Y = minPullBoxY).Min(Function(item) item.X)
            '最も右側のプルボックスのX軸
            maxPullBoxX = pullBoxiesPairX.Where(Function(item) item.Y = minPullBoxY).Max(Function(item) item.X)
        End If

        '室内機位置を取得
        Dim IndoorPostionHash As New Dictionary(Of Integer, List(Of SdoPoint))
        ' Builds, per 200-unit band, the leftmost ([0]) and rightmost ([1]) pin of the units in
        ' that band. The key is Y rounded up to a multiple of 200, so Y 350 and Y 400 both go to
        ' key 400. Vertical runs use these extents to stay clear of the units. Indoor units are
        ' filtered by floor only.
        For Each Item As IndoorUnit In _ts.IndoorUnits
            If Item.Shape Is Nothing OrElse Item.FloorKey <> iFloorkey Then
                Continue For
            End If

            Dim tKey As Integer = CInt(Math.Ceiling(Item.Shape.Pin.Y / 200) * 200)
            ' A band's first unit fills both slots. Later units replace [0] only when further left
            ' and [1] only when further right, so ties keep the earlier pin.
            If IndoorPostionHash.ContainsKey(tKey) = False Then
                Dim tVal As New List(Of SdoPoint)
                tVal.Add(Item.Shape.Pin)
                tVal.Add(Item.Shape.Pin)
                IndoorPostionHash.Add(tKey, tVal)
            Else
                If IndoorPostionHash(tKey)(0).X > Item.Shape.Pin.X Then
                    IndoorPostionHash(tKey)(0) = Item.Shape.Pin
                End If
                If IndoorPostionHash(tKey)(1).X < Item.Shape.Pin.X Then
                    IndoorPostionHash(tKey)(1) = Item.Shape.Pin
                End If
            End If
        Next

        ' Leak detector interfaces count only when they are on this floor and among the root
        ' shapes.
        For Each Item As LeakDetectorIF In _ts.LeakDetectorIFs
            If Item.Shape Is Nothing OrElse Item.FloorKey <> iFloorkey OrElse rootList.Contains(Item.Shape) = False Then
                Continue For
            End If

            Dim tKey As Integer = CInt(Math.Ceiling(Item.Shape.Pin.Y / 200) * 200)
            If IndoorPostionHash.ContainsKey(tKey) = False Then
                Dim tVal As New List(Of SdoPoint)
                tVal.Add(Item.Shape.Pin)
                tVal.Add(Item.Shape.Pin)
                IndoorPostionHash.Add(tKey, tVal)
            Else
                If IndoorPostionHash(tKey)(0).X > Item.Shape.Pin.X Then
                    IndoorPostionHash(tKey)(0) = Item.Shape.Pin
                End If
                If IndoorPostionHash(tKey)(1).X < Item.Shape.Pin.X Then
                    IndoorPostionHash(tKey)(1) = Item.Shape.Pin
                End If
            End If
        Next

        ' Ventilators and ERV kits are filtered by membership in rootList only, not by floor.
        For Each Item As Ventilator In _ts.Ventilators
            If Item.Shape Is Nothing OrElse rootList.Contains(Item.Shape) = False Then
                Continue For
            End If

            Dim tKey As Integer = CInt(Math.Ceiling(Item.Shape.Pin.Y / 200) * 200)
            If IndoorPostionHash.ContainsKey(tKey) = False Then
                Dim tVal As New List(Of SdoPoint)
                tVal.Add(Item.Shape.Pin)
                tVal.Add(Item.Shape.Pin)
                IndoorPostionHash.Add(tKey, tVal)
            Else
                If IndoorPostionHash(tKey)(0).X > Item.Shape.Pin.X Then
                    IndoorPostionHash(tKey)(0) = Item.Shape.Pin
                End If
                If IndoorPostionHash(tKey)(1).X < Item.Shape.Pin.X Then
                    IndoorPostionHash(tKey)(1) = Item.Shape.Pin
                End If
            End If
        Next
        For Each Item As ERVKit In _ts.ERVKits
            If Item.Shape Is Nothing OrElse rootList.Contains(Item.Shape) = False Then
                Continue For
            End If

            Dim tKey As Integer = CInt(Math.Ceiling(Item.Shape.Pin.Y / 200) * 200)
            If IndoorPostionHash.ContainsKey(tKey) = False Then
                Dim tVal As New List(Of SdoPoint)
                tVal.Add(Item.Shape.Pin)
                tVal.Add(Item.Shape.Pin)
                IndoorPostionHash.Add(tKey, tVal)
            Else
                If IndoorPostionHash(tKey)(0).X > Item.Shape.Pin.X Then
                    IndoorPostionHash(tKey)(0) = Item.Shape.Pin
                End If
                If IndoorPostionHash(tKey)(1).X < Item.Shape.Pin.X Then
                    IndoorPostionHash(tKey)(1) = Item.Shape.Pin
                End If
            End If
        Next

        ' cloneList is a deferred query, re-evaluated at each use, over every root shape not
        ' tagged as an outdoor unit.
        Dim cloneList = rootList.Where(Function(item) TypeOf item.Tag IsNot OutdoorUnit)
        '電源系統電線始点～終点を描画|IJ
        If pullBoxiesPairX IsNot Nothing AndAlso pullBoxiesPairX.Count > 0 AndAlso cloneList.Any = True Then
            '電源始点を描画｜項目シート｜SW｜分岐の線
            If _ts.SystemName = "Ventilators" OrElse _ts.SystemName = "ERV" Then
                drawVentilatorSupply(iFloorkey, layer, pullBoxiesPairX(0), lineColor, drawMode, cloneList.ToList())
            Else
                drawIndoorSupply(iFloorkey, layer, pullBoxiesPairX(0), lineColor, drawMode, cloneList.ToList())
            End If
        End If

        'プルボックス間の電線始点～終点を描画
        Dim intLineCnt As Integer = 0
        ' When set, the first branch drawn in the final loop does not add its pick point back into
        ' pullBoxies; only one branch consumes the flag.
        Dim isChangePointToMFS As Boolean = False
        Dim removePoint As Point = Nothing
        ' Joins each sorted pull box to the next; with fewer than two boxes the loop does not run.
        ' Each line starts at pFirst and ends at pSecond's X.
        For PBLine As Integer = 0 To pullBoxiesPairX.Count - 2
            Dim line As New List(Of Point)
            '2D配置図のプルボックス座標（始点）
            pFirst = pullBoxiesPairX(PBLine)
            '2D配置図のプルボックス座標（終点）
            pSecond = pullBoxiesPairX(PBLine + 1)
            'プルボックス間の直線距離
            Dim pbLineDistance As Point = pFirst - CType(pSecond, Size)
            '先頭のプルボックス座標を記憶する
            pStart = pFirst
            ' pbLineDistance is pFirst minus pSecond. For example, (400,800) and (600,400) give
            ' (-200,400), and subtracting its Y from pStart.Y later brings the run down to Y 400.
            line.Add(pStart)
            Dim mfsPullBox As Boolean = False
            ' controllersFirstBox marks the same-band case, in which pSecond is kept rather than
            ' passed to removePullBox at the end of the pass.
            Dim controllersFirstBox As Boolean = False

            ' On the last pair with undrawn multi-header selectors, the bands of the first sorted
            ' box and pSecond are compared by band centre, (Y\200)*200+100, so Y 430 gives 500. In
            ' the same band, selectors are hooked from here. If pSecond is in a higher band, a
            ' hook is needed when any selector lies above pFirst; in a lower band, when any lies
            ' below. drawMode 1 also counts selectors at pFirst's exact Y.
            If PBLine = pullBoxiesPairX.Count - 2 AndAlso fsGroupList.Any AndAlso fsGroupList.Count > cnt Then
                If drawMode = 0 OrElse drawMode = 1 Then
                    Dim point1 As Point = pullBoxiesPairX(0)
                    Dim pullboxpoint1 As Integer = (((point1.Y \ 200) * 200) + 100)
                    Dim pullboxpoint2 As Integer = (((pSecond.Y \ 200) * 200) + 100)

                    If pullboxpoint2 - pullboxpoint1 = 0 Then
                        If fsGroupList.Any Then
                            mfsPullBox = True
                            controllersFirstBox = True
                            isChangePointToMFS = True
                        End If
                    ElseIf pullboxpoint2 - pullboxpoint1 > 0 Then
                        If fsGroupList.Where(Function(item) If(drawMode = 0, item.Shape.Pin.Y > pFirst.Y, item.Shape.Pin.Y >= pFirst.Y)).Any Then
                            mfsPullBox = True
                        End If
                    Else
                        If fsGroupList.Where(Function(item) If(drawMode = 0, item.Shape.Pin.Y < pFirst.Y, item.Shape.Pin.Y <= pFirst.Y)).Any Then
                            mfsPullBox = True
                        End If
                    End If
                End If

            End If

            Dim isPlusLine As Boolean = False
            Dim lastLinePoint As Point
            ' A detour is built only when the boxes differ in Y or a multi-header hook is needed.
            ' Otherwise the line is just pFirst plus the point at pSecond's X on the same Y.
            If pbLineDistance.Y <> 0 OrElse mfsPullBox Then
                Dim preSecondIndex As Integer = 50

                'プルボックス座標間の相対座標が一つ下の階層にあるか 基準：200
                'Point.Y1ブロック 200 なので → Y軸を２００単位に揃える
                Dim secondtoMFSPointY As Integer = CInt(Math.Floor(pSecond.Y / 200) * 200)
                ' The bands scanned run from pFirst's Y rounded to the nearest 200 down to
                ' pSecond's Y floored. pFirst.Y 850 gives 800 and pSecond.Y 430 gives 400, so
                ' bands 800, 600 and 400 are checked. When pSecond is higher, the Step -200 loop
                ' runs zero times and the extent keeps its default.
                Dim firsttoMFSPointY As Integer = CInt(Math.Floor((pFirst.Y + 100) / 200) * 200)

                'First座標、Second座標と同じならば移動しないのでそのまま描画
                '移動する場合

                ' First座標とSecond座標が上下で異なる階の場合
                If isPlus Then
                    ' A right-hand run is placed one block past the rightmost unit, plus 90. A
                    ' rightmost pin X of 1130 gives 1000+200+90 = 1290 in mode 0, and 1310 in mode
                    ' 1 after the drawMode shift.
                    preSecondIndex += 40
                    Dim maxIndoorX As Integer = 0
                    ' maxIndoorX keeps the largest rightmost pin X across the scanned bands; bands
                    ' with no unit are skipped.
                    For i As Integer = firsttoMFSPointY To secondtoMFSPointY Step -200
                        If IndoorPostionHash.ContainsKey(i) AndAlso maxIndoorX < IndoorPostionHash(i)(1).X Then
                            maxIndoorX = CInt(IndoorPostionHash(i)(1).X)
                        End If
                    Next
                    '基準座標をリセット
                    pStart.X = CInt(Math.Floor(maxIndoorX / 200) * 200)
                    'プラス方向なので大きくするための1ブロックの値
                    pStart.X = pStart.X + 200

                    pStart.X = pStart.X + preSecondIndex
                    'フレームとの重なり判定
                    If drawMode > 0 Then pStart.X = pStart.X + (10 * (drawMode + 1))
                Else
                    ' A left-hand run starts from the canvas width, takes the smallest leftmost
                    ' pin X in the bands, floors it to 200 and shifts it by -30 plus
                    ' MoveMFSOffsetX per drawMode step. A pin X of 450 gives 370 in mode 0.
                    Dim tDefaultX As Integer = _ts.CanvasBlockCount_X * 200
                    For i As Integer = firsttoMFSPointY To secondtoMFSPointY Step -200
                        If IndoorPostionHash.ContainsKey(i) AndAlso tDefaultX > IndoorPostionHash(i)(0).X Then
                            tDefaultX = CInt(IndoorPostionHash(i)(0).X)
                        End If
                    Next
                    pStart.X = CInt(Math.Floor(tDefaultX / 200) * 200)
                    pStart.X = pStart.X + (-30 + (MoveMFSOffsetX * drawMode))
                End If
                ' If a right-hand run would lie left of the outdoor-unit trigger and the trigger Y
                ' is within (pSecond.Y, pFirst.Y], the run is moved to trigger X plus
                ' preSecondIndex (90).
                If (isPlus AndAlso triggerPoint.X - pStart.X > 0) AndAlso triggerPoint.Y <= pFirst.Y AndAlso triggerPoint.Y > pSecond.Y Then
                    pStart.X = triggerPoint.X + preSecondIndex
                End If

                ' Keeps the run on the canvas. A negative X becomes MoveMFSOffsetX. An X at or
                ' beyond CanvasBlockCount_X*200 is pulled back 10 in mode 0, so 10 blocks give
                ' 1990, and is set to the edge itself in mode 1.
                If pStart.X < 0 Then
                    pStart.X = MoveMFSOffsetX
                ElseIf pStart.X >= _ts.CanvasBlockCount_X * 200 Then
                    pStart.X = (_ts.CanvasBlockCount_X * 200) - ((1 - drawMode) * 10)
                End If

                '描画始点をSecond座標とする
                line.Add(New Point(pStart))
                ' Pick points are claimed first come, first served, because each pass skips
                ' selectors already in pickPointDic. This pass takes selectors sitting exactly at
                ' the run's start point, highest first, and the first one gets that point itself.
                If fsGroupList.Any Then
                    Dim fsGroupListTempP = fsGroupList.Where(Function(item) item.Shape.Pin.X = pStart.X AndAlso pStart.Y = item.Shape.Pin.Y).OrderByDescending(Function(item) item.Shape.Pin.Y).ThenBy(Function(item) item.Shape.Pin.X)
                    If fsGroupListTempP.Any Then
                        '最も上にあるフローセレクタYが最大のからPinY-基準さがす
                        Dim maxYTemp As Integer = -1
                        Dim maxXTemp As Integer = -1
                        For Each Item As FlowSelector In fsGroupListTempP
                            If pickPointDic.ContainsKey(Item) Then Continue For
                            ' Within a pass, a selector at the same Y as the previous one is
                            ' hooked beside that previous selector: half its width plus 20 toward
                            ' the run, and 10 below its Y. With previous X 1500, width 100 and run
                            ' X 1290, this gives X 1430. A selector at a new Y is hooked on the
                            ' run at its own Y minus 10.
                            If maxYTemp < 0 Then
                                pickPointDic.Add(Item, pStart)
                            Else
                                If maxYTemp = Item.Shape.Pin.Y Then
                                    Dim mfsPoint = New Point(maxXTemp, Item.Shape.Pin.Y - 10)
                                    If pStart.X < mfsPoint.X Then
                                        mfsPoint.X -= (Item.Shape.Width / 2 + 20)
                                    Else
                                        mfsPoint.X += (Item.Shape.Width / 2 + 20)
                                    End If
                                    pickPointDic.Add(Item, mfsPoint)
                                Else
                                    pickPointDic.Add(Item, New Point(pStart.X, Item.Shape.Pin.Y - 10))
                                End If
                            End If
                            maxYTemp = Item.Shape.Pin.Y
                            maxXTemp = Item.Shape.Pin.X
                        Next
                    End If
                    '最も上にあるフローセレクタYが最大のからPinY-基準さがす
                    Dim fsGroupListTempR = fsGroupList.Where(Function(item) item.Shape.Pin.X - pStart.X >= 0).OrderByDescending(Function(item) item.Shape.Pin.Y).ThenBy(Function(item) item.Shape.Pin.X - pStart.X)
                    If fsGroupListTempR.Any Then
                        Dim maxYTemp2 As Integer = -1
                        Dim maxXTemp2 As Integer = -1
                        For Each Item As FlowSelector In fsGroupListTempR
                            If pickPointDic.ContainsKey(Item) Then Continue For
                            If maxYTemp2 < 0 Then
                                pickPointDic.Add(Item, New Point(pStart.X, Item.Shape.Pin.ToPoint.Y - 10))
                            Else
                                If maxYTemp2 = Item.Shape.Pin.Y Then
                                    Dim mfsPoint = New Point(maxXTemp2, Item.Shape.Pin.Y - 10)
                                    If pStart.X < mfsPoint.X Then
                                        mfsPoint.X -= (Item.Shape.Width / 2 + 20)
                                    Else
                                        mfsPoint.X += (Item.Shape.Width / 2 + 20)
                                    End If
                                    pickPointDic.Add(Item, mfsPoint)
                                Else
                                    pickPointDic.Add(Item, New Point(pStart.X, Item.Shape.Pin.ToPoint.Y - 10))
                                End If
                            End If
                            maxYTemp2 = Item.Shape.Pin.Y
                            maxXTemp2 = Item.Shape.Pin.X
                        Next
                    End If
                    ' On the last pair only, selectors on the run's X, lowest first, pick up any
                    ' point still unassigned.
                    If PBLine = pullBoxiesPairX.Count - 2 AndAlso fsGroupList.Any Then
                        If drawMode = 0 OrElse drawMode = 1 Then
                            Dim fsGroupList3 = fsGroupList.Where(Function(item) item.Shape.Pin.X = pStart.X).OrderBy(Function(item) item.Shape.Pin.Y).ThenBy(Function(item) item.Shape.Pin.X - pStart.X)
                            If fsGroupList3.Any Then
                                Dim maxYTemp3 As Integer = -1
                                Dim maxXTemp3 As Integer = -1
                                For Each Item As FlowSelector In fsGroupList3
                                    If pickPointDic.ContainsKey(Item) Then Continue For
                                    If maxYTemp3 < 0 Then
                                        pickPointDic.Add(Item, pStart)
                                    Else
                                        If maxYTemp3 = Item.Shape.Pin.Y Then
                                            Dim mfsPoint = New Point(maxXTemp3, Item.Shape.Pin.Y - 10)
                                            If pStart.X < mfsPoint.X Then
                                                mfsPoint.X -= (Item.Shape.Width / 2 + 20)
                                            Else
                                                mfsPoint.X += (Item.Shape.Width / 2 + 20)
                                            End If
                                            pickPointDic.Add(Item, mfsPoint)
                                        Else
                                            pickPointDic.Add(Item, New Point(pStart.X, Item.Shape.Pin.Y - 10))
                                        End If
                                    End If
                                    maxYTemp3 = Item.Shape.Pin.Y
                                    maxXTemp3 = Item.Shape.Pin.X
                                Next
                            End If
                        End If
                    End If
                End If
                ' pStart.Y becomes pSecond.Y, which completes the vertical run at the detour X.
                pStart.Y = pStart.Y - pbLineDistance.Y
                line.Add(New Point(pStart))

                ' Equal Y here means the run had no height change. That happens only when a
                ' multi-header hook forced a detour between boxes on one row.
                Dim chkSecondP As Point = line(line.Count - 1)
                Dim chkFirstP As Point = line(line.Count - 2)
                'Yが等しい
                If chkSecondP.Y = chkFirstP.Y Then
                    '描画パス軌道修正中・・・垂直時処理
                    isPlusLine = True
                    lastLinePoint = New Point(pStart)
                End If
                '描画パス軌道修正中・・・垂直時処理
                isPlus = Not isPlus
                intLineCnt += 1
            End If
            pStart.X = pSecond.X
            line.Add(New Point(pStart))
            ' In the same-row case the detour points are removed, leaving the straight
            ' pFirst-to-pSecond line. A separate segment from pSecond's position out to the detour
            ' X is added instead.
            If isPlusLine Then
                For index = line.Count - 2 To 1 Step -1
                    line.RemoveAt(index)
                Next
                Dim mLine As New List(Of Point)
                mLine.Add(pStart)
                mLine.Add(lastLinePoint)
                points.Add(mLine)
            End If
            'メインフローがある場合、
            Dim removeKey As String = String.Empty
            ' On the last pair with multi-header selectors, pSecond is passed to removePullBox
            ' unless the same-band case set controllersFirstBox. Otherwise, a box on the lowest
            ' row is chosen when it is the row end on the side isPlus now points to, the right end
            ' when true. The pSecond check runs last, so its choice wins.
            If PBLine = pullBoxiesPairX.Count - 2 AndAlso fsGroupList.Any AndAlso (drawMode = 0 OrElse drawMode = 1) Then
                If Not controllersFirstBox Then
                    removeKey = pSecond.ToString
                    removePoint = pSecond
                End If
            Else
                If pFirst.Y = minPullBoxY Then
                    If isPlus AndAlso pFirst.X = maxPullBoxX Then
                        removeKey = pFirst.ToString
                        removePoint = pFirst
                    ElseIf Not isPlus AndAlso pFirst.X = minPullBoxX Then
                        removeKey = pFirst.ToString
                        removePoint = pFirst
                    End If
                End If

                If pSecond.Y = minPullBoxY Then
                    If isPlus AndAlso pSecond.X = maxPullBoxX Then
                        removeKey = pSecond.ToString
                        removePoint = pSecond
                    ElseIf Not isPlus AndAlso pSecond.X = minPullBoxX Then
                        removeKey = pSecond.ToString
                        removePoint = pSecond
                    End If
                End If

            End If
            If removeKey <> String.Empty Then
                ' Selectors on the chosen box's X that still lack a pick point take the end of
                ' this line.
                Dim mfsListtemp = fsGroupList.Where(Function(item) item.Shape.Pin.X = pStart.X)
                If mfsListtemp.Any Then
                    For Each Item As FlowSelector In mfsListtemp
                        If Not pickPointDic.ContainsKey(Item) Then
                            pickPointDic.Add(Item, pStart)
                        End If
                    Next
                End If
                ' The box is identified by the text of Point.ToString.
                removePullBox(pullBoxies, removeKey)
            End If
            points.Add(line)
        Next
        '直接接続対応
        If pullBoxiesPairX.Count = 1 Then
            ' With a single pull box there is no pair to join. A hook line toward the multi-header
            ' selectors is built instead; when no selector remains, the box's text goes to
            ' removePullBox.
            intLineCnt = 0
            For idx As Integer = 0 To pullBoxiesPairX.Count - 1
                Dim line As New List(Of Point)

                pFirst = pullBoxiesPairX(idx)

                'ピックをメインフローのX軸セレクタ
                If fsGroupList.Any AndAlso fsGroupList.Count > cnt AndAlso (drawMode = 0 OrElse drawMode = 1) Then
                    Dim preSecondIndex As Integer = 50
                    ' pSecond is still (0,0) because the pair loop never ran, so with pFirst.Y 630
                    ' the scan covers bands 600, 400, 200 and 0.
                    Dim secondtoMFSPointY As Integer = CInt(Math.Floor(pSecond.Y / 200) * 200)
                    Dim firsttoMFSPointY As Integer = CInt(Math.Floor(pFirst.Y / 200) * 200)
                    'マルチヘッダは左、右に分けて置く

                    isChangePointToMFS = True
                    pStart = pFirst
                    line.Add(pStart)
                    If isPlus Then
                        preSecondIndex += 40
                        Dim tPreXXX As Integer = 0
                        For i As Integer = firsttoMFSPointY To secondtoMFSPointY Step -200
                            If IndoorPostionHash.ContainsKey(i) AndAlso tPreXXX < IndoorPostionHash(i)(1).X Then
                                tPreXXX = CInt(IndoorPostionHash(i)(1).X)
                            End If
                        Next
                        '基準座標をリセット
                        pStart.X = CInt(Math.Floor(tPreXXX / 200) * 200)
                        'プラス方向なので大きくするための1ブロックの値
                        pStart.X = pStart.X + 200

                        pStart.X = pStart.X + preSecondIndex
                        If drawMode > 0 Then pStart.X = pStart.X + (10 * (drawMode + 1))
                    Else

                        Dim tDefaultX As Integer = _ts.CanvasBlockCount_X * 200
                        For i As Integer = firsttoMFSPointY To secondtoMFSPointY Step -200
                            If IndoorPostionHash.ContainsKey(i) AndAlso tDefaultX > IndoorPostionHash(i)(0).X Then
                                tDefaultX = CInt(IndoorPostionHash(i)(0).X)
                            End If
                        Next
                        '基準座標をリセット
                        pStart.X = CInt(Math.Floor(tDefaultX / 200) * 200)
                        pStart.X = pStart.X + (-30 + (MoveMFSOffsetX * drawMode))
                    End If
                    If pStart.X < 0 Then
                        pStart.X = MoveMFSOffsetX
                    ElseIf pStart.X >= _ts.CanvasBlockCount_X * 200 Then
                        pStart.X = (_ts.CanvasBlockCount_X * 200) - ((1 - drawMode) * 10)
                    End If
                    '描画始点をSecond座標とする
                    line.Add(New Point(pStart))

                    If fsGroupList.Any Then
                        ' Selectors above the box, highest first, and then those below it, lowest
                        ' first, receive pick points as in the pair loop; drawMode 1 puts
                        ' selectors at the box's own Y in the first group.
                        Dim fsGroupListTempP = fsGroupList.Where(Function(item) If(drawMode = 0, item.Shape.Pin.Y > pFirst.Y, item.Shape.Pin.Y >= pFirst.Y)).OrderByDescending(Function(item) item.Shape.Pin.Y).ThenBy(Function(item) item.Shape.Pin.X - pFirst.X)
                        If fsGroupListTempP.Any Then
                            '最も上にあるフローセレクタYが最大のからPinY-基準さがす
                            Dim maxYTemp As Integer = -1
                            Dim maxXTemp As Integer = -1
                            For Each Item As FlowSelector In fsGroupListTempP
                                If pickPointDic.ContainsKey(Item) Then Continue For
                                If maxYTemp < 0 Then
                                    pickPointDic.Add(Item, pStart)
                                Else
                                    If maxYTemp = Item.Shape.Pin.Y Then
                                        Dim mfsPoint = New Point(maxXTemp, Item.Shape.Pin.Y - 10)
                                        If pStart.X < mfsPoint.X Then
                                            mfsPoint.X -= (Item.Shape.Width / 2 + 20)
                                        Else
                                            mfsPoint.X += (Item.Shape.Width / 2 + 20)
                                        End If
                                        pickPointDic.Add(Item, mfsPoint)
                                    Else
                                        pickPointDic.Add(Item, New Point(pStart.X, Item.Shape.Pin.Y - 10))
                                    End If
                                End If
                                maxYTemp = Item.Shape.Pin.Y
                                maxXTemp = Item.Shape.Pin.X
                            Next
                        End If
                        Dim fsGroupListTempN = fsGroupList.Where(Function(item) If(drawMode = 0, item.Shape.Pin.Y < pFirst.Y, item.Shape.Pin.Y <= pFirst.Y)).OrderBy(Function(item) item.Shape.Pin.Y).ThenBy(Function(item) item.Shape.Pin.X - pFirst.X)
                        If fsGroupListTempN.Any Then
                            '最も上にあるフローセレクタYが最大のからPinY-基準さがす
                            Dim maxYTemp As Integer = -1
                            Dim maxXTemp As Integer = -1
                            For Each Item As FlowSelector In fsGroupListTempN
                                If pickPointDic.ContainsKey(Item) Then Continue For
                                If maxYTemp < 0 Then
                                    pickPointDic.Add(Item, pStart)
                                Else
                                    If maxYTemp = Item.Shape.Pin.Y Then
                                        Dim mfsPoint = New Point(maxXTemp, Item.Shape.Pin.Y - 10)
                                        If pStart.X < mfsPoint.X Then
                                            mfsPoint.X -= (Item.Shape.Width / 2 + 20)
                                        Else
                                            mfsPoint.X += (Item.Shape.Width / 2 + 20)
                                        End If
                                        pickPointDic.Add(Item, mfsPoint)
                                    Else
                                        pickPointDic.Add(Item, New Point(pStart.X, Item.Shape.Pin.Y - 10))
                                    End If
                                End If
                                maxYTemp = Item.Shape.Pin.Y
                                maxXTemp = Item.Shape.Pin.X
                            Next
                        End If
                    End If
                    ' This hook line is pFirst followed by the run point, with no vertical leg.
                    intLineCnt += 1
                    points.Add(line)
                Else
                    '複数のプルボックスでないなら、Point(line)追加しない
                    If fsGroupList.Any AndAlso fsGroupList.Count > cnt Then
                        ' In other draw modes, each remaining selector is hooked at its own pin.
                        For Each item As FlowSelector In fsGroupList
                            If Not pickPointDic.ContainsKey(item) Then
                                pickPointDic.Add(item, item.Shape.Pin.ToPoint)
                            End If
                        Next
                    Else
                        '室内機各系統の先頭プルボックス座標
                        removePullBox(pullBoxies, pFirst.ToString)
                    End If
                End If
            Next
        End If
        ' Draws one branch per multi-header selector not yet drawn, in the dictionary's
        ' enumeration order. In drawMode 1, a divided supply is drawn from the first non-outdoor
        ' root shape instead.
        If pickPointDic.Any Then
            For Each FS As FlowSelector In pickPointDic.Keys
                If Not drawnFlowSelectorKeys.Contains(FS.Shape.Key) Then
                    drawnFlowSelectorKeys.Add(FS.Shape.Key)
                    If drawMode = 1 Then
                        drawMFSSupplyDivide(iFloorkey, layer, FS.Shape, CType(defaultLineColor, Color), drawMode, cloneList.First)
                    Else
                        Dim fsPoint = FS.Shape.Pin.ToPoint
                        Dim folderPointList As New List(Of Point)
                        Dim fsEdgePoint As Point
                        pStart = pickPointDic(FS)
                        folderPointList.Add(pStart)

                        ' The first branch after isChangePointToMFS was set clears the flag
                        ' instead of adding its pick point to pullBoxies; later branches add
                        ' theirs.
                        If isChangePointToMFS Then
                            isChangePointToMFS = False
                        Else
                            pullBoxies.Add(pStart)
                        End If

                        '始点をFS座標と同じ階にする
                        pStart.Y = fsPoint.Y
                        ' The branch goes to 10 below the selector's pin Y.
                        pStart.Y = pStart.Y - 10
                        '軌道補正後配管がプルボックと一致する場合
                        If folderPointList.Last.Y = pStart.Y Then
                            ' When the pick point already lies at that height, the first existing
                            ' segment in points that passes through it is split there. The part
                            ' after the point becomes a new polyline, and the original now ends at
                            ' the point. Both loops exit right after the split, so the enumeration
                            ' of points is not resumed after the list has grown.
                            Dim ChangedPath As Boolean = False

                            For Each listt In points
                                For intPointsSearchIndex As Integer = 0 To listt.Count - 2
                                    Dim lineSdoPoint As New SdoPoint(pStart)
                                    Dim lineSdoPoint1 As New SdoPoint(listt(intPointsSearchIndex))
                                    Dim lineSdoPoint2 As New SdoPoint(listt(intPointsSearchIndex + 1))

                                    '掛軸上にある場合処理分岐
                                    If SdoTools.PointOnLine(lineSdoPoint, lineSdoPoint1, lineSdoPoint2) Then
                                        Dim path As New List(Of Point)
                                        path.Add(New Point(pStart))
                                        For i As Integer = intPointsSearchIndex + 1 To listt.Count - 1
                                            path.Add(CType(listt(i), Point))
                                        Next
                                        points.Add(path)
                                        For i As Integer = listt.Count - 1 To intPointsSearchIndex + 2 Step -1
                                            listt.RemoveAt(i)
                                        Next
                                        listt(intPointsSearchIndex + 1) = New Point(pStart)
                                        ChangedPath = True
                                        Exit For
                                    End If
                                Next
                                '掛軸上にある場合処理分岐
                                If ChangedPath = True Then Exit For
                            Next
                        Else
                            ' Otherwise a vertical leg down or up to the branch height is added.
                            folderPointList.Add(pStart)

                        End If
                        '始点で軌道を変えるにX座標
                        If pStart.X < fsPoint.X Then
                            ' The branch approaches from the pick point's side. It goes to that
                            ' edge (pin X minus or plus half the width), moved out by
                            ' MoveMFSOffsetX, then ends at the edge 10 higher, level with the pin.
                            ' With pin (1500,800), width 100 and pick X 1290, the edge is 1450 and
                            ' the last point is (1450,800).
                            pStart.X = CInt(fsPoint.X - (FS.Shape.Width / 2))
                            fsEdgePoint = pStart
                            pStart.X = pStart.X - MoveMFSOffsetX
                        Else
                            pStart.X = CInt(fsPoint.X + (FS.Shape.Width / 2))
                            fsEdgePoint = pStart
                            pStart.X = pStart.X + MoveMFSOffsetX
                        End If
                        folderPointList.Add(pStart)
                        pStart.Y = pStart.Y + 10
                        pStart.X = fsEdgePoint.X
                        folderPointList.Add(pStart)
                        points.Add(folderPointList)
                    End If
                End If
            Next
        End If
        ' The returned lines are not grouped by kind, and a segment split above appears as two
        ' entries.
        Return points
    End Function

#End Region

End Class
