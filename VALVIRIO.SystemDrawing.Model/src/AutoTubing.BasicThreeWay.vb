' Draws the basic three-way tubing layout from one start shape to a set of end shapes. First it
' groups the end shapes into rows by pin Y and runs layout checks. On the first failure it shows a
' localized warning and returns False. Otherwise it clears earlier command-drawn tubing and draws
' a riser from the start shape. Each row then gets a horizontal header with the row's shapes
' dropped onto it; rows are linked by a trunk that runs out to a return X on the right and back to
' an entry X on the left. Eligible indoor units are grouped under multi-port flow selectors, and
' the remaining indoor units are handed to SetSingleFlowSelector at the end.
Imports System.Windows.Forms
Imports Belnedex.DrawingObjects
Imports MultiLanguageUtility

Imports VALVIRIO.SystemDrawing.Model.GlobalModule
Imports Belnedex.DrawingObjects.SdoConst

Partial Public Class AutoTubing

#Region "manual tubingフィールド"
#Region "方向"

#End Region
#End Region

    ''' <summary>
    ''' 配管の基本パターンの作図
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function BasicAutoTubing_3Way(ByVal startShape As SdoImageShape _
                                      , ByVal endShapeList As List(Of SdoImageShape)) As Boolean
        '処理を開始してよいか？(開始していいならtrue 却下ならfalse)
        Dim ret As Boolean = False
        Dim msg As String = ""

        '内外Shape上辺の一覧
        Dim baseShapeYList As New List(Of Double)
        '内外shape一覧(Y-X一覧)
        Dim yxShapeTable As New SortedDictionary(Of Double, SortedDictionary(Of Double, SdoImageShape))
        '外Y一覧
        Dim ouShapeYList As Dictionary(Of Double, Boolean) = New Dictionary(Of Double, Boolean)
        '内Y一覧
        Dim iuShapeYList As New List(Of Double)

        ' Builds the distinct row Ys and two per-row sets. One marks which rows hold indoor units.
        ' The other maps each row Y to True only while every shape seen on that row is a Riser.
        For Each eShape In endShapeList
            If Not baseShapeYList.Contains(eShape.Pin.Y) Then
                baseShapeYList.Add(eShape.Pin.Y)
                ouShapeYList.Add(eShape.Pin.Y, True)
            End If
            If TypeOf eShape.Tag Is IndoorUnit AndAlso Not iuShapeYList.Contains(eShape.Pin.Y) Then
                iuShapeYList.Add(eShape.Pin.Y)
            End If
            ' The row's flag is cleared by any non-Riser shape, whether or not the row was first
            ' seen here, so True ends up meaning "riser-only row".
            If Not TypeOf eShape.Tag Is Riser Then
                ouShapeYList(eShape.Pin.Y) = False
            End If
        Next

        '内外shape一覧の値を下から入れられるように降順にする
        baseShapeYList.Sort()
        ' Rows now run from the largest Y to the smallest. Index 0 is the row nearest the canvas
        ' top (CanvasBlockCount_Y * 200), and every later loop walks rows in this order.
        baseShapeYList.Reverse()
        iuShapeYList.Sort()
        iuShapeYList.Reverse()

        For Each baseY In baseShapeYList
            Dim retXShapeTable As New SortedDictionary(Of Double, SdoImageShape)
            For Each eShape In endShapeList
                If baseY = eShape.Pin.Y Then
                    ' Keys are X values, so two end shapes with the same X on one row make Add
                    ' throw. Within a row, shapes are enumerated by ascending X.
                    retXShapeTable.Add(eShape.Pin.X, eShape)
                End If
            Next
            yxShapeTable.Add(baseY, retXShapeTable)
        Next

        Dim isG3Port As Boolean = False

        ' The returned pattern later picks the return and entry offsets in the Select Case below.
        Dim TubingPattern As OutdoorUnitPositionKeys = CheckTubingPattern(True, isG3Port, True _
                                                                          )
        For vDataIndex As Integer = 0 To baseShapeYList.Count - 1

            If isG3Port Then
                Dim sPin As SdoPoint = startShape.Pin
                ' For a three-port start, the start must not sit exactly one 200 grid block above
                ' a row whose X span covers it. Example: a row at Y 1000 with shapes from X 400 to
                ' 1600 and a start at (800, 1200) is rejected with D0055M0006.
                If sPin.IdenticalY(baseShapeYList(vDataIndex) + 200) Then
                    Dim u = yxShapeTable(baseShapeYList(vDataIndex)).First
                    If u.Value.Pin.X <= startShape.Pin.X Then
                        u = yxShapeTable(baseShapeYList(vDataIndex)).Last
                        If u.Value.Pin.X >= startShape.Pin.X Then
                            msg = ResourceUtility.GetInstance.GetString("D0055M0006")

                            MessageBox.Show(msg _
                                            , Application.ProductName _
                                            , MessageBoxButtons.OK _
                                            , MessageBoxIcon.Exclamation)
                            Return ret
                        End If
                    End If
                End If
            End If

        Next

        '一番上の内外Shapeがあるインデックスを決定する
        Dim startIndex As Integer = 0

        '内外Shapeがある一番下のインデックスを決定する
        For vDataIndex As Integer = 0 To baseShapeYList.Count - 1

            ' Finds the first row, from the top, that is not riser-only. If every row is
            ' riser-only, startIndex stays 0.
            If ouShapeYList(baseShapeYList(vDataIndex)) = False Then
                startIndex = vDataIndex
                Exit For
            End If
        Next


        For vDataIndex As Integer = startIndex + 1 To baseShapeYList.Count - 1
            '内外Shapeが重なっていないか？
            If ouShapeYList(baseShapeYList(vDataIndex)) = False Then
                ' Consecutive non-riser-only rows must be at least 400 apart after rounding.
                ' Example: rows at 1400 and 1200 differ by 200, so the layout is refused with
                ' D0055M0007. Riser-only rows are skipped by this check.
                If ConvertValue.Round(baseShapeYList(startIndex), 0) - ConvertValue.Round(baseShapeYList(vDataIndex), 0) < 400 Then
                    msg = ResourceUtility.GetInstance.GetString("D0055M0007")

                    MessageBox.Show(msg _
                                    , Application.ProductName _
                                    , MessageBoxButtons.OK _
                                    , MessageBoxIcon.Exclamation)
                    Return ret
                End If
                startIndex = vDataIndex
            End If
        Next

        If iuShapeYList.Any Then
            ' The highest indoor row needs at least one 200 block of room under the canvas top.
            ' Example: 10 blocks give 2000, so an indoor row at 1900 leaves 100 and is refused.
            If Me._ts.CanvasBlockCount_Y * 200 - ConvertValue.Round(iuShapeYList.First, 0) < 200 Then

                msg = ResourceUtility.GetInstance.GetString("D0055M0008")

                MessageBox.Show(msg _
                                , Application.ProductName _
                                , MessageBoxButtons.OK _
                                , MessageBoxIcon.Exclamation)
                Return ret
            End If
        End If

        '3wayシリンダ同士が重なっている場合は処理を終了
        For Each eShape In endShapeList
            ' Only non-Riser end shapes ask TooNearStartAndEndShape to apply its indoor-unit
            ' handling.
            Dim IsIUInclude As Boolean = False
            If TypeOf eShape.Tag Is Riser = False Then
                IsIUInclude = True
            End If
            If Me.TooNearStartAndEndShape(startShape, eShape, IsIUInclude) Then
                ' The warning text depends on whether the start itself is a Riser.
                If TypeOf startShape.Tag Is Riser Then
                    msg = ResourceUtility.GetInstance.GetString("D0055M0026")
                Else
                    msg = ResourceUtility.GetInstance.GetString("D0055M0006")
                End If
                MessageBox.Show(msg _
                                , Application.ProductName _
                                , MessageBoxButtons.OK _
                                , MessageBoxIcon.Exclamation)
                Return ret
            End If
        Next

        '配管スタートシリンダが立上り配管であれば
        '終端子シリンダに重なっているかどうか？
        For Each eShape In endShapeList
            If TypeOf eShape.Tag Is Riser Then

                For Each ushape In endShapeList
                    If TypeOf ushape.Tag Is Riser = False Then
                        Dim dsa As SdoRectangle = GetDisableSetArea(ushape)

                        ' A disabled area shorter than 400 has its top raised by 200 before the
                        ' test below.
                        If dsa.Height < 400 Then
                            dsa.Top += 200
                        End If

                        ' A riser end shape fails when its pin lies inside that area, edges
                        ' included. The test uses Bottom and Top as the low and high Y.
                        If Not (eShape.Pin.X < dsa.Left OrElse
                                eShape.Pin.X > dsa.Right OrElse
                                eShape.Pin.Y < dsa.Bottom OrElse
                                eShape.Pin.Y > dsa.Top) Then
                            msg = ResourceUtility.GetInstance.GetString("D0055M0026")
                            MessageBox.Show(msg _
                                    , Application.ProductName _
                                    , MessageBoxButtons.OK _
                                    , MessageBoxIcon.Exclamation)
                            Return ret
                        End If
                    End If
                Next
            End If
        Next

        Dim multiFSKindList As New List(Of Integer)
        ' Collects the distinct branch counts (port counts) of selectable multi flow selectors. A
        ' selector qualifies when it is not hidden, not kW, matches the document cycle, and either
        ' has no division keys or includes the system's division key.
        Dim multiFSList = (From fs In FixedDatas.FlowSelectors _
                               Where fs.HideFlag = False _
                                   AndAlso (fs.DivisionKeys.Count = 0 _
                                            OrElse fs.DivisionKeys.Contains(Me._ts.SystemDivisionKey)) _
                                   AndAlso fs.Cycle.Contains(Me._ts.Document.Properties.Cycle) _
                                   AndAlso fs.IskW = False)

        If multiFSList.Any Then
            For Each multiFS In multiFSList
                If Not multiFSKindList.Contains(multiFS.BranchCount) Then
                    multiFSKindList.Add(multiFS.BranchCount)
                End If
            Next
        End If

        ' Aborts when no multi-port kind is available but some indoor unit would need one. Such a
        ' unit is one in a multiport or unset FS mode whose capacity code is under any of the four
        ' port thresholds. All checks run before ClearTubingObjects, so a refused layout leaves
        ' the existing drawing untouched.
        If multiFSKindList.Count = 0 AndAlso
            (_ts.UseFsUnit = 0 OrElse
             _ts.UseFsUnit = UseFsUnits.Multiport_UVseries OrElse
             _ts.UseFsUnit = UseFsUnits.Multiport_Useries) AndAlso
            endShapeList.Any(Function(s)
                                 Dim iu = TryCast(s.Tag, IndoorUnit)
                                 Return iu IsNot Nothing AndAlso
                                     (iu.Master(False).CapacityCode < _maxCapacityCode6Port OrElse
                                      iu.Master(False).CapacityCode < _maxCapacityCode4Port OrElse
                                      iu.Master(False).CapacityCode < _maxCapacityCode8Port OrElse
                                      iu.Master(False).CapacityCode < _maxCapacityCode12Port)
                             End Function) Then
            MessageBox.Show("Not found selectable multi-FS.")
            Return ret
        End If

        'コマンドで作図されたシステム解除
        Me._ts.ClearTubingObjects(False)

        '戻り配管X(実寸)
        Dim returnX_MM As Double = Me._iuRangeRect.Right
        If isG3Port Then
            returnX_MM = Math.Max(returnX_MM, Me._ouRangeRect.Right)
        End If

        ' The return X is the larger of the indoor and outdoor range right edges. The entry X
        ' (returnXCV12) starts at the indoor range left edge.
        returnX_MM = Math.Max(returnX_MM, _ouRangeRect.Right)

        Dim returnXCV12 As Double = '配管進入X(実寸)
            Me._iuRangeRect.Left

        ' Top patterns widen the loop by _returnOffset10 on the right and _returnOffset6 on the
        ' left. Bottom and inner patterns use _returnOffset10 and _returnOffset5. Patterns not
        ' listed keep the unshifted values.
        Select Case TubingPattern
            Case OutdoorUnitPositionKeys.上外右端 _
                      , OutdoorUnitPositionKeys.上外右内 _
                      , OutdoorUnitPositionKeys.上外左内 _
                      , OutdoorUnitPositionKeys.上外左端 _
                      , OutdoorUnitPositionKeys.上外左外 _
                      , OutdoorUnitPositionKeys.上外右外 _
                      , OutdoorUnitPositionKeys.上端右端 _
                      , OutdoorUnitPositionKeys.上端右内 _
                      , OutdoorUnitPositionKeys.上端左内 _
                      , OutdoorUnitPositionKeys.上端左端 _
                      , OutdoorUnitPositionKeys.上端左外

                returnX_MM += _returnOffset10
                returnXCV12 -= _returnOffset6
            Case OutdoorUnitPositionKeys.下端右外 _
                      , OutdoorUnitPositionKeys.下端右内 _
                      , OutdoorUnitPositionKeys.下外右外 _
                      , OutdoorUnitPositionKeys.下端右端 _
                      , OutdoorUnitPositionKeys.内側右内 _
                      , OutdoorUnitPositionKeys.下端左内 _
                      , OutdoorUnitPositionKeys.下端左端 _
                      , OutdoorUnitPositionKeys.下端左外 _
                      , OutdoorUnitPositionKeys.下外右端 _
                      , OutdoorUnitPositionKeys.下外右内 _
                      , OutdoorUnitPositionKeys.下外左内 _
                      , OutdoorUnitPositionKeys.下外左端 _
                      , OutdoorUnitPositionKeys.下外左外 _
                      , OutdoorUnitPositionKeys.内側右端 _
                      , OutdoorUnitPositionKeys.内側左外 _
                      , OutdoorUnitPositionKeys.内側左端 _
                      , OutdoorUnitPositionKeys.内側左内

                returnX_MM += _returnOffset10
                returnXCV12 -= _returnOffset5
            Case OutdoorUnitPositionKeys.上端右外, OutdoorUnitPositionKeys.内側右外
                returnX_MM = _ouRangeRect.Right + _returnOffset10
                returnXCV12 -= _returnOffset5
                ' These two patterns measure the return X from the outdoor range alone and then
                ' take the three-port riser branch below.
                isG3Port = True
        End Select

        ' Both X values are clamped so they stay at least _returnOffset3 inside the canvas width
        ' and the left edge.
        returnX_MM = Math.Min(returnX_MM, Me._ts.CanvasBlockCount_X * 200 - _returnOffset3)
        returnXCV12 = Math.Max(returnXCV12, _returnOffset3)

        '分岐最上部
        Dim topOfBranching As Double = Me._ts.CanvasBlockCount_Y * 200

        Dim firstDataShape As SdoImageShape = Nothing
        Dim firstEndShape As SdoImageShape = Nothing

        Dim baseShape As SdoImageShape = Nothing
        Dim lastDataShape As SdoImageShape = Nothing

        For Each eShape In endShapeList

            If eShape.Pin.Y = baseShapeYList(0) Then

                If firstDataShape Is Nothing Then
                    firstDataShape = eShape
                Else
                    If eShape.Pin.X > firstDataShape.Pin.X Then
                        firstDataShape = eShape
                    End If
                End If


                If firstEndShape Is Nothing Then
                    firstEndShape = eShape
                Else
                    If eShape.Pin.X < firstEndShape.Pin.X Then
                        firstEndShape = eShape
                    End If
                End If
            End If

            If eShape.Pin.Y = baseShapeYList(baseShapeYList.Count - 1) Then

                If baseShape Is Nothing Then
                    baseShape = eShape
                Else
                    If eShape.Pin.X > baseShape.Pin.X Then
                        baseShape = eShape
                    End If
                End If


                If lastDataShape Is Nothing Then
                    lastDataShape = eShape
                Else
                    If eShape.Pin.X < lastDataShape.Pin.X Then
                        lastDataShape = eShape
                    End If
                End If
            End If
        Next

        Dim isUpSideOnly As Boolean = False
        '開始シリンダと同じX値の室内机が接続されている一番上の座標
        Dim topYIU As SdoPoint = startShape.Pin

        ' For a three-port start that is not on a row, the riser is extended down to the nearest
        ' row Y. The exception is a start within the indoor range that has a shape directly in
        ' line with it on a smaller-Y row; that case sets isUpSideOnly and is drawn later as a
        ' detour.
        If isG3Port AndAlso Not baseShapeYList.Contains(topYIU.Y) Then
            '開始シリンダより上に室内Shapeが無ければ開始シリンダの一個上の座標
            '開始シリンダより上に室内Shapeがあれば
            '1つ上の空きマス目を設定
            If startShape.Pin.ToRoundY <= _iuRangeRect.Top Then
                For Each baseY In baseShapeYList

                    ' Only rows with smaller Y than the start are searched for a shape at the
                    ' start's X.
                    If baseY < topYIU.Y Then
                        For Each ite In yxShapeTable(baseY)
                            Dim shape = ite.Value

                            If shape.Pin.IdenticalX(startShape.Pin.X) Then
                                isUpSideOnly = True
                                Exit For
                            End If
                        Next
                    End If

                    If isUpSideOnly Then
                        Exit For
                    End If
                Next
            End If

            If Not isUpSideOnly Then
                ' Steps down in 200 blocks until a row Y matches exactly. Example: rows at 1800,
                ' 1000 and 600 with a start at 1400 give 1200, then 1000. If the search passes
                ' below the last row or above the first, it falls back to the start's own Y.
                Do Until baseShapeYList.Contains(topYIU.Y)
                    topYIU.Y -= 200

                    If (baseShapeYList.Last > topYIU.Y OrElse
                    baseShapeYList.First < topYIU.Y) Then
                        topYIU.Y = startShape.Pin.Y
                        Exit Do
                    End If
                Loop
            End If

        End If

        ' The riser stops 70 below the chosen Y, so the horizontal run sits clear of that row.
        topYIU.Y += -70

        ConnectVertices(startShape.Pin, topYIU)

        '開始Shapeと垂直な座標(始点 配管開始直後座標 終点)
        Dim verticalPin1 As New SdoPoint

        ' Pattern 上外左外 keeps the riser's X. Every other pattern moves left to the indoor range
        ' left minus _returnOffset6. Either way X is never below 0.
        If TubingPattern = OutdoorUnitPositionKeys.上外左外 Then
            verticalPin1 = topYIU
            verticalPin1.X = Math.Max(verticalPin1.X, 0)
        Else
            verticalPin1 = New SdoPoint(Me._iuRangeRect.Left - _returnOffset6 _
                                       , topYIU.Y)
            verticalPin1.X = Math.Max(verticalPin1.X, 0)
        End If
        ConnectVertices(topYIU, verticalPin1)

        ' The +10 nudge keeps the per-row trunk at returnXCV12 off the X of this first vertical
        ' leg.
        If returnXCV12 = verticalPin1.X Then
            returnXCV12 += 10
        End If
        Dim directionPin_CV12_2 As New SdoPoint(verticalPin1.X, Me._iuRangeRect.Top + 200)

        ' The leg normally reaches one block above the indoor range top. If that point is above
        ' the riser by less than _returnOffset10, the leg turns downward to _returnOffset3 below
        ' instead.
        If directionPin_CV12_2.Y - verticalPin1.Y > 0 AndAlso
            directionPin_CV12_2.Y - verticalPin1.Y < _returnOffset10 Then
            directionPin_CV12_2.Y = verticalPin1.Y - _returnOffset3
        End If

        ' The leg never ends higher than one branch width below the canvas top.
        directionPin_CV12_2.Y = Math.Min(directionPin_CV12_2.Y, topOfBranching - _branchWidth)
        ConnectVertices(verticalPin1, directionPin_CV12_2)

        '最後の分岐を作図した座標+分岐幅
        'まず配管スタート直後座標を代入
        Dim connectTubingPin1 As New SdoPoint(directionPin_CV12_2)

        'マニホールドの対象外Shape一覧
        Dim iuShapeList As New List(Of SdoImageShape)

        '作図された端の横枝までの高さ
        Dim eh As Integer = 0
        Dim isStart As Boolean = True

        Dim isBasePointX As Boolean

        Dim sesTopPin As New SdoPoint(-1000, 0)

        Dim isSEThanking As Boolean = False
        Dim sesTopIndex As Integer = -1
        Dim needVertical As Boolean = True

        Dim adjustCV11 As Boolean = False

        ' Each pass draws one row's header and drops, places its flow selectors, and then either
        ' draws the trunk to the next row or defers it. A deferred row is merged with the next
        ' one, and its header Y and state carry over.
        For baseShapeIndex = 0 To baseShapeYList.Count - 1

            Dim currentYPos As Double = baseShapeYList(baseShapeIndex)
            Dim fdp As Double = baseShapeYList(baseShapeYList.Count - 1)
            isBasePointX = fdp.Equals(currentYPos)

            '内外Shape上辺座標とその座標に存在する内外ShapeのDictionary
            Dim IUExistIUAndOUShapeTable As New SortedList(Of Double, IndoorUnit)

            If isStart Then
                ' eh holds the grid index of the first row of the current merged group. Example: Y
                ' 1400 gives 1400 \ 200 = 7. It is re-read only after a row completes, because
                ' Continue For skips the isStart reset.
                eh = CInt(Math.Round(currentYPos) \ 200)
                isStart = False
            End If

            '開始シリンダより下の横枝を作図中、最上部の列まで来たら
            If isUpSideOnly Then
                ' On the first row with smaller Y than the start, the header is rerouted. It runs
                ' out to the return X, down to _returnOffset10 below the start, back to the entry
                ' X, and down one branch width. adjustCV11 then makes this row's header begin from
                ' that point.
                If currentYPos < startShape.Pin.ToRoundY Then
                    '一列上の行に進入する配管を作図
                    Dim inputTubingPin_4 = connectTubingPin1
                    Dim inputTubingPin_5 As New SdoPoint(returnX_MM _
                                                         , inputTubingPin_4.Y)
                    ConnectVertices(inputTubingPin_4, inputTubingPin_5)
                    '対象Shapeより10下の座標
                    Dim inputTubingPin_6 As New SdoPoint(inputTubingPin_5.X _
                                                         , startShape.Pin.Y - _returnOffset10)
                    ConnectVertices(inputTubingPin_5, inputTubingPin_6)
                    Dim inputTubingPin_7 As New SdoPoint(returnXCV12, inputTubingPin_6.Y)
                    ConnectVertices(inputTubingPin_6, inputTubingPin_7)

                    Dim inputTubingPin_8 As New SdoPoint(inputTubingPin_7.X _
                                                         , inputTubingPin_7.Y - _branchWidth)
                    ConnectVertices(inputTubingPin_7, inputTubingPin_8)
                    connectTubingPin1 = inputTubingPin_8
                    isUpSideOnly = False
                    adjustCV11 = True
                End If
            End If

            Dim shapeTop As Double = connectTubingPin1.Y
            ' shapeTop is the Y of this row's horizontal header; every drop on the row ends there.
            shapeTop = Math.Min(shapeTop, topOfBranching - _branchWidth)

            ' By default the trunk returns at _returnOffset10 below the row Y. A row after a merge
            ' overrides this with eh * 200.
            Dim movingPin As Double = currentYPos - _returnOffset10

            '1以上の場合はコネクタを作図して分岐幅Y分下げる
            Dim connectTubingPin2 As New SdoPoint

            Dim needFS4 As Boolean = False

            ' With 4-port but no 8-port selectors, a row with more than seven shapes is checked
            ' for 8 eligible indoor units. These are counted by ascending X and the count stops at
            ' the first ineligible one. Exactly 8 forces two 4-port groups instead of one larger
            ' group. Example: 8 eligible then 1 ineligible gives 8, so the row is split.
            If multiFSKindList.Contains(4) _
                AndAlso Not multiFSKindList.Contains(8) _
                Then
                If yxShapeTable(currentYPos).Count > 7 Then
                    Dim iuCount As Integer = 0
                    For Each ite In yxShapeTable(currentYPos)
                        Dim iu = TryCast(ite.Value.Tag, IndoorUnit)

                        If iu Is Nothing = False Then
                            If (_ts.UseFsUnit <> 0 AndAlso
                                _ts.UseFsUnit <> UseFsUnits.Multiport_UVseries AndAlso
                                _ts.UseFsUnit <> UseFsUnits.Multiport_Useries) OrElse
                                (iu.Master(False).CapacityCode >= _maxCapacityCode6Port AndAlso
                                iu.Master(False).CapacityCode >= _maxCapacityCode4Port) Then
                                Exit For
                            Else
                                iuCount += 1
                            End If

                        End If
                    Next

                    If iuCount = 8 Then
                        needFS4 = True
                    End If
                End If
            End If

            '内機数の激しい向きに向かってぶち当たるまで作図(対象辺上に存在する内外Shapeすべて)
            For Each iuDic In yxShapeTable(currentYPos)

                Dim needAdd As Boolean = False
                Dim targetIU = TryCast(iuDic.Value.Tag, IndoorUnit)

                If Not targetIU Is Nothing Then

                    ' An indoor unit is queued for a multi-port selector when the FS mode is unset
                    ' or multiport and its capacity code is under at least one of the four port
                    ' thresholds.
                    If (_ts.UseFsUnit = 0 OrElse
                        _ts.UseFsUnit = UseFsUnits.Multiport_UVseries OrElse
                        _ts.UseFsUnit = UseFsUnits.Multiport_Useries) AndAlso
                        (targetIU.Master(False).CapacityCode < _maxCapacityCode6Port OrElse
                         targetIU.Master(False).CapacityCode < _maxCapacityCode4Port OrElse
                         targetIU.Master(False).CapacityCode < _maxCapacityCode8Port OrElse
                         targetIU.Master(False).CapacityCode < _maxCapacityCode12Port) Then

                        needAdd = True
                    End If

                    ' Any indoor unit on the row records the row's grid index, whether it is
                    ' queued or not; this drives the merge test after the row.
                    sesTopIndex = CInt(Math.Round(currentYPos) \ 200)
                End If

                If needAdd Then
                    IUExistIUAndOUShapeTable.Add(iuDic.Key, targetIU)
                End If

                Dim hadTerminal As Boolean = False

                If needAdd Then
                    ' AndAlso binds tighter than OrElse. The queue is flushed at the row's last
                    ' shape, at 4 queued when needFS4 is set, or when the queue reaches the
                    ' largest available port count.
                    hadTerminal = iuDic.Equals(yxShapeTable(currentYPos).Last) _
                        OrElse needFS4 AndAlso IUExistIUAndOUShapeTable.Count = 4 _
                        OrElse IUExistIUAndOUShapeTable.Count = multiFSKindList.Max
                Else
                    Dim inputTubingPin_0 As New SdoPoint(iuDic.Value.Pin.X, shapeTop)
                    ConnectVertices(iuDic.Value.Pin, New SdoPoint(iuDic.Value.Pin.X, shapeTop))

                    If Not (targetIU Is Nothing) Then
                        'マニホールドの対象から除外
                        iuShapeList.Add(iuDic.Value)
                    End If
                    connectTubingPin2 = New SdoPoint(iuDic.Value.Pin.X, shapeTop)

                    ' An ineligible shape is tubed straight up to the header. It also ends any
                    ' pending group, so the queued units are flushed before later shapes.
                    ' Ineligible indoor units are kept for single selectors.
                    If IUExistIUAndOUShapeTable.Count > 0 Then
                        hadTerminal = True
                    End If
                End If

                If hadTerminal Then

                    Dim w1cFS As FlowSelector = Nothing
                    Dim w1cSFS As SdoImageShape = Nothing

                    ' The smallest available port kind that holds the queue is chosen. The
                    ' selector sits one block above the row, offset from the first queued X by 0,
                    ' _returnOffset3, _branchWidth or _returnOffset6 for 4, 6, 8 or 12 ports. If
                    ' no kind fits, nothing is placed and the queue is just cleared.
                    If IUExistIUAndOUShapeTable.Count <= 4 AndAlso
                        multiFSKindList.Contains(4) Then

                        Dim wkey = IUExistIUAndOUShapeTable.First
                        Dim fSLocation As New SdoPoint(wkey.Key, currentYPos + 200)

                        SetFlowSelector(fSLocation, w1cFS, w1cSFS, _ts.UseFsUnit _
                                            , FsPortCounts.Multi4Port, True _
                                            )
                    ElseIf IUExistIUAndOUShapeTable.Count <= 6 AndAlso
                        multiFSKindList.Contains(6) Then

                        Dim wkey = IUExistIUAndOUShapeTable.First
                        Dim fSLocation As New SdoPoint(wkey.Key + _returnOffset3 _
                                                       , currentYPos + 200)

                        SetFlowSelector(fSLocation, w1cFS, w1cSFS, _ts.UseFsUnit _
                                            , FsPortCounts.Multi6Port, True _
                                            )
                    ElseIf IUExistIUAndOUShapeTable.Count <= 8 AndAlso
                        multiFSKindList.Contains(8) Then

                        Dim wkey = IUExistIUAndOUShapeTable.First
                        Dim fSLocation As New SdoPoint(wkey.Key + _branchWidth _
                                                       , currentYPos + 200)

                        SetFlowSelector(fSLocation, w1cFS, w1cSFS, _ts.UseFsUnit _
                                            , FsPortCounts.Multi8Port, True _
                                            )
                    ElseIf IUExistIUAndOUShapeTable.Count <= 12 AndAlso
                           multiFSKindList.Contains(12) Then

                        Dim wkey = IUExistIUAndOUShapeTable.First
                        Dim fSLocation As New SdoPoint(wkey.Key + _returnOffset6 _
                                                       , currentYPos + 200)

                        SetFlowSelector(fSLocation, w1cFS, w1cSFS, _ts.UseFsUnit _
                                            , FsPortCounts.Multi12Port, True _
                                            )
                    End If

                    ' When a selector was placed, its units are tubed and its first function point
                    ' is linked _returnOffset3 left, then up to the header. connectTubingPin2
                    ' tracks the rightmost drop X on the row.
                    If w1cFS Is Nothing = False Then
                        'オートチューブ
                        FlowSelectorAutoTubing_Vertical(w1cFS, IUExistIUAndOUShapeTable)
                        Dim Verticallocation = w1cSFS.FunctionPoints.First.Location.ToRoundPoint
                        Dim directionPin_CV11 = New SdoPoint(Verticallocation.X - _returnOffset3, Verticallocation.Y)
                        ConnectVertices(Verticallocation, directionPin_CV11)
                        ConnectVertices(directionPin_CV11, New SdoPoint(directionPin_CV11.X, shapeTop))

                        If connectTubingPin2.X < directionPin_CV11.X Then
                            connectTubingPin2 = New SdoPoint(directionPin_CV11.X, shapeTop)
                        End If
                    End If
                    ' The queue is emptied after every flush, so each group starts fresh.
                    IUExistIUAndOUShapeTable.Clear()
                End If
            Next

            ' sesTopPin keeps the rightmost drop X across all rows of a merged group.
            If sesTopPin.X < connectTubingPin2.X Then
                sesTopPin.X = connectTubingPin2.X
            End If

            '次の処理を行う室内Shapeがあるか？
            '内機数の激しい向きに向かい,次の処理行がある場合は
            If baseShapeIndex < baseShapeYList.Count - 1 Then
                Dim nextRow As Integer = CInt(Math.Round(baseShapeYList(baseShapeIndex + 1)) \ 200)

                ' A row with indoor units is merged with the next when the next row's grid index
                ' is this row's index or one above. Continue For then skips the trunk and the
                ' end-of-row resets, so the next row shares this header.
                If sesTopIndex >= 0 Then
                    If nextRow >= sesTopIndex AndAlso nextRow <= sesTopIndex + 1 Then
                        isSEThanking = True
                        Continue For
                    End If
                Else
                    Dim hStart As Boolean = False

                    ' For a row without indoor units, the scan looks ahead for indoor units until
                    ' a row at index eh - 2 or lower is reached. If any are found, the merge
                    ' window widens to eh - 1 through eh.
                    For i = baseShapeIndex + 1 To baseShapeYList.Count - 1
                        Dim y As Double = baseShapeYList(i)
                        Dim nexty As Integer = CInt(Math.Round(y) \ 200)

                        If eh - 2 >= nexty Then
                            Exit For
                        End If

                        For Each ite In yxShapeTable(y)

                            If TypeOf ite.Value.Tag Is IndoorUnit Then
                                hStart = True
                                Exit For
                            End If
                        Next
                    Next
                    If hStart Then
                        If eh >= nextRow AndAlso eh - 1 <= nextRow Then
                            isSEThanking = True
                            Continue For
                        End If
                    Else
                        ' Without indoor units ahead, only a next row at exactly index eh is
                        ' merged.
                        If eh >= nextRow AndAlso eh <= nextRow Then
                            isSEThanking = True
                            Continue For
                        End If
                    End If
                End If
            End If

            ' Reached on the row that closes a merged group. The group's rightmost drop is used,
            ' and the trunk returns at grid line eh * 200; eh is re-read from this row when it
            ' holds indoor units.
            If isSEThanking Then
                connectTubingPin2.X = sesTopPin.X

                'エンドシリンダシチュエーション 414
                If sesTopIndex >= 0 Then

                    eh = CInt(Math.Round(currentYPos) \ 200)

                End If
                'eh:前人のエンドがあるひとつ右上ののセット始まり高さ
                movingPin = eh * 200
            End If

            ' The last row only joins its rightmost drop to the incoming trunk, with no return
            ' loop. An unset connectTubingPin1 falls back to the first vertical leg's end.
            If isBasePointX Then
                If connectTubingPin1.Equals(New SdoPoint) Then
                    '一番下の内外Shapeが最初と同じ場合
                    ConnectVertices(directionPin_CV12_2, connectTubingPin2)
                Else
                    ConnectVertices(connectTubingPin1, connectTubingPin2)
                End If

            Else
                '横枝作図
                Dim horizontalPin1 As New SdoPoint(returnX_MM, shapeTop)

                '4分岐までで最後まで作図するかどうか？
                If needVertical Then
                    ' Only the first completed row runs its header from the vertical leg, or from
                    ' the detour end when adjustCV11 is set. Later rows start at the entry X.
                    If adjustCV11 Then
                        ConnectVertices(connectTubingPin1, horizontalPin1)
                    Else
                        ConnectVertices(directionPin_CV12_2, horizontalPin1)
                    End If
                Else
                    ConnectVertices(New SdoPoint(returnXCV12, shapeTop), horizontalPin1)
                End If

                ' The trunk runs down the right side at the return X to movingPin, back left to
                ' the entry X, then down one branch width. That end becomes the next row's header
                ' Y through connectTubingPin1.
                Dim connectTubingPin3 As New SdoPoint(horizontalPin1.X, movingPin)
                ConnectVertices(horizontalPin1, connectTubingPin3)

                Dim connectTubingPin4 As New SdoPoint(returnXCV12, movingPin)
                ConnectVertices(connectTubingPin3, connectTubingPin4)
                '本体分岐幅手前まで作図
                Dim connectTubingPin5 As _
                    New SdoPoint(connectTubingPin4.X, connectTubingPin4.Y - _branchWidth)

                '本体分岐
                ConnectVertices(connectTubingPin4, connectTubingPin5)
                'ここで作図終了した座標を次のループで使うために設定
                connectTubingPin1 = connectTubingPin5
            End If
            ' Per-row state is reset only when a row completes; merged rows skip this, so their
            ' state carries into the next row.
            isStart = True

            sesTopPin.X = -1000
            isSEThanking = False
            sesTopIndex = -1
            needVertical = False
            adjustCV11 = False
        Next

        ' Indoor units excluded from the multi-port groups are given single flow selectors.
        If iuShapeList.Count > 0 Then
            SetSingleFlowSelector(iuShapeList)
        End If

        ' True is reached only after every check has passed and all tubing has been drawn.
        ret = True

        Return ret
    End Function

End Class
