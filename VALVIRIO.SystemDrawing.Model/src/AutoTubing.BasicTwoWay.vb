' Two AutoTubing routines lay out return piping for a two-line system by joining pin points and
' bend points with ConnectVertices, after earlier tubing is removed through
' _ts.ClearTubingObjects. Both show a warning and stop before clearing anything when an end shape
' shares the start shape's X and 200-unit Y band, or when two end shapes do. BasicAutoTubing_2Way
' uses the shared rectangles _iuRangeRect and _ouRangeRect and draws only when end shapes sit on
' both the top and the bottom edge of the inner range. It then runs a return from the start shape
' into the inner range and gives each end shape a stub, a link to its right neighbour or a detour
' around the rows. BasicAutoTubing_2Way_Branched groups end shapes by rectangle top, links each
' row horizontally and ties all rows to one vertical trunk left of the leftmost shape, which the
' start shape's return then joins.
Imports System.Windows.Forms
Imports Belnedex.DrawingObjects
Imports MultiLanguageUtility
Imports VALVIRIO.SystemDrawing.Model.GlobalModule

Imports TD = Teigha.Geometry
Imports TG = Teigha.GraphicsInterface
Imports TDEntities = Teigha.DatabaseServices


Partial Public Class AutoTubing

#Region "Tubing System Parametors"

    '配管同士の間隔


#End Region
    ''' <summary>
    ''' ・内栓は、2系統の場合、３通りある。
    ''' ・方向制御つき２系統\3way分岐弁
    ''' ・方向制御無し２系統
    ''' ・上流2系統（高圧、低圧）\下流2系統（HP蒸気供給、蒸気還り） の場合、１通りのみ。
    ''' </summary>
    ''' <param name="startShape"></param>
    ''' <param name="endShapeList"></param>
    ''' <remarks></remarks>
    Private Sub BasicAutoTubing_2Way( _
                                       ByVal startShape As SdoImageShape _
                                  , ByVal endShapeList As List(Of SdoImageShape))

        ' Pin.X および Pin.Y 座標が同じものが複数ある場合、なにもしない
        Dim msg As String = ""

        ' The loop below fills these two. startLeft becomes the leftmost end shape whose block top
        ' equals the inner range top, and startRight the rightmost whose block bottom equals the
        ' inner range bottom. If either stays Nothing, the routine draws nothing and shows no
        ' message.
        Dim startLeft As SdoShape = Nothing
        Dim startRight As SdoShape = Nothing

        '機器グループ内のシェイプを取得する
        For Each shape As SdoImageShape In endShapeList
            Dim sr As GlobalModule.SdoRectangle = GlobalModule.GetBlockRect(shape.Pin)
            If sr.Top = _iuRangeRect.Top Then   '一段目にあるシェイプの場合
                If startLeft Is Nothing Then
                    startLeft = shape   '初回は無条件に戻り管接続開始シェイプ（左側）に設定する
                Else
                    ' Strict less-than keeps the shape found first when two share the same X.
                    If shape.Pin.X < startLeft.Pin.X Then
                        startLeft = shape   'Ｘ座標がより左に位置すれば接続開始シェイプ（左側）として保持
                    End If
                End If
            End If

            ' This is not an ElseIf, so one shape whose block spans the inner range from top edge
            ' to bottom edge can become both startLeft and startRight.
            If sr.Bottom = _iuRangeRect.Bottom Then '二段目にあるシェイプの場合
                If startRight Is Nothing Then
                    startRight = shape  '初回は無条件に戻り管接続開始シェイプ（右側）に設定する
                Else
                    ' Strict greater-than likewise keeps the earlier shape when X values tie.
                    If shape.Pin.X > startRight.Pin.X Then
                        startRight = shape  'Ｘ座標がより右に位置すれば接続開始シェイプ（右側）として保持
                    End If
                End If
            End If
        Next

        ' All checks and drawing sit inside this test, so the overlap warnings appear only once
        ' both row ends were found.
        If Not startLeft Is Nothing AndAlso Not startRight Is Nothing Then
            ' Pin.X および Pin.Y 座標が同じ機器がある場合、警告を表示して終了
            Dim startShapeY As Integer = CInt(startShape.Pin.Y \ 200)
            ' Integer division by 200 puts Y values into rows. At the same X, pins at Y 450 and
            ' 590 both give 2 and count as overlapping, while 590 and 610 give 2 and 3 and do not.
            For Each target In endShapeList
                If startShape.Pin.X = target.Pin.X _
                    AndAlso CInt(target.Pin.Y \ 200) = startShapeY Then

                    '同じ位置に追加する戻り管は作成できません
                    If TypeOf (startShape.Tag) Is Riser Then
                        ' The message key depends on whether the start shape's Tag is a Riser.
                        ' Either way the routine exits before any tubing is cleared.
                        msg = ResourceUtility.GetInstance().GetString("D0055M0026")
                    Else
                        msg = ResourceUtility.GetInstance().GetString("D0055M0006")
                    End If

                    MessageBox.Show(msg, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Exit Sub
                End If
            Next

            ' Pin座標が重なっている機器がある場合、警告を表示して終了
            For Each shape In endShapeList
                For Each target In endShapeList
                    ' The inner loop stops when it reaches the outer shape itself, so each shape
                    ' is compared only with those before it. Each pair is therefore tested once,
                    ' about n*(n-1)/2 tests for n shapes.
                    If shape Is target Then
                        Exit For
                    End If
                    If shape.Pin.X = target.Pin.X Then
                        Dim shapeY As Integer = CInt(shape.Pin.Y \ 200)
                        Dim targetY As Integer = CInt(target.Pin.Y \ 200)
                        If shapeY = targetY Then

                            ' 設置場所が重なっている機器が存在します。配管作成を中止します。
                            msg = ResourceUtility.GetInstance.GetString("D0055M0025")
                            MessageBox.Show(msg, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Warning)

                            Exit Sub
                        End If
                    End If
                Next
            Next

            '管の作成と配管オブジェクトの生成処理を開始します。
            Me._ts.ClearTubingObjects(False)

            'P0125 対応
            Dim reversed As Boolean
            ' True when the start pin has a smaller Y than the left row-end shape. It later
            ' decides which left offset sv7 uses when the row's leftmost block starts exactly at
            ' the inner range's left edge.
            reversed = startShape.Pin.Y < startLeft.Pin.Y

            'SV1:戻り位置(外形範囲外)
            Dim sv1 As New SdoPoint( _
                startShape.Pin.X, _
                Me._ouRangeRect.Bottom + _branchWidth _
                )
            ' The first leg keeps the start pin's X and runs to _branchWidth past the outer
            ' range's bottom edge.
            Me.ConnectVertices(startShape.Pin, sv1)

            '内部範囲左上機器への配管
            Dim sv3 As New SdoPoint

            '既存レイアウトの配管情報取得（外形範囲を優先する）
            If (_ouRangeRect.Right <= _iuRangeRect.Left) AndAlso (_ouRangeRect.Bottom >= _iuRangeRect.Top) Then
                '外形範囲の右側に内部矩形がある場合
                '内部範囲左上機器への配管が外形範囲からも直接配管する

                'sv2 をスキップする
                sv3 = sv1
            Else
                'P0125対応 2010/03/15
                'ＶＳシリーズから４系統流路機能の対応による処理を初期化
                sv3.Y = sv1.Y

                '戻り管の接続先X座標を決める
                If _ouRangeRect.Top >= _iuRangeRect.Top Then
                    'P0231 対応 接続先が内形範囲の内側にならないよう変更
                    '外形範囲上部の機器が内部範囲の上部の機器と同じ段にある場合
                    sv3.X = GetBlockRect(startLeft.Pin).Left
                Else
                    ' The value is clamped at 0, so when _iuRangeRect.Left is smaller than
                    ' _returnOffset6 the turn sits on the canvas edge rather than at a negative X.
                    sv3.X = Math.Max(_iuRangeRect.Left - _returnOffset6, 0) ' 戻り位置
                End If
                ' Only this branch draws the sv1-to-sv3 leg. When sv3 was set equal to sv1, no
                ' zero-length segment is made.
                ConnectVertices(sv1, sv3)
            End If

            '内部範囲への配管
            Dim sv2 As New SdoPoint( _
                                sv3.X, _
                                _iuRangeRect.Top - _returnOffset3 _
                            )
            ' sv3 and sv2 share X, so this is a vertical run to _returnOffset3 short of the inner
            ' range top. The next call adds a horizontal run at that height to the left row-end
            ' shape's X.
            ConnectVertices(sv3, sv2)
            ConnectVertices(sv2, New SdoPoint(startLeft.Pin.X, sv2.Y))

            ' 下段グループ機器への配管
            For Each endShape As SdoImageShape In endShapeList
                Dim r As GlobalModule.SdoRectangle = GlobalModule.GetBlockRect(endShape.Pin)

                ' The right row-end shape gets only its own vertical stub. Every other shape also
                ' gets a link to a neighbour or a detour.
                If endShape.Equals(startRight) Then
                    ' グループの右にある機器への配管
                    ConnectVertices(endShape.Pin, _
                                     New SdoPoint( _
                                         endShape.Pin.X, _
                                         r.Top - _returnOffset3 _
                                     ))
                Else
                    ' sv4 and other are built from the same X and Y, so other is simply the top of
                    ' this shape's stub.
                    Dim sv4 As New SdoPoint(endShape.Pin.X, r.Top - _returnOffset3)
                    '対象機器への垂直線配管
                    ConnectVertices(endShape.Pin, sv4)

                    '非対象機器への垂直線配管
                    Dim other As New SdoPoint(sv4.X, r.Top - _returnOffset3)

                    '非対象機器の水平方向に機器があるかどうか調べるループ
                    Dim corrX As Double = 0.0
                    ' This loop looks for the nearest shape to the right on the same corrected
                    ' row: among shapes with a larger X, the smallest X wins, and 0.0 means none
                    ' was found. For example, on a row at X 400, 800 and 1200, the shape at 400
                    ' gets corrX 800.
                    For Each endS As SdoImageShape In endShapeList
                        If Me.GetCorrectCoordinate(endS.Pin.Y, False) = Me.GetCorrectCoordinate(endShape.Pin.Y, False) Then
                            'P0125対応
                            If endS.Pin.X > endShape.Pin.X Then
                                If corrX = 0.0 OrElse _
                                    endS.Pin.X < corrX Then
                                    'その部品をセット
                                    corrX = endS.Pin.X
                                End If
                            End If
                        End If
                    Next

                    ' With no neighbour to the right, the pipe detours through four points. It
                    ' runs out past this block to sv5, vertically to sv6, horizontally to sv7 and
                    ' then into the row found near sv7.
                    If corrX = 0.0 Then
                        '機器水平配管のない場合、非対象機器横への垂直線配管
                        'P0071対応

                        '初期値（対象シェイプのX座標を暫定で設定）
                        Dim endShape_Right As Double = 0.0
                        endShape_Right = GetBlockRect(endShape.Pin).Right ' 配管先のX

                        ' When the outer range starts at or to the right of this block's right
                        ' edge, and its bottom is at most the block bottom, the detour uses the
                        ' outer range's right edge instead.
                        If Me._ouRangeRect.Left >= endShape_Right AndAlso Me._ouRangeRect.Bottom <= GetBlockRect(endShape.Pin).Bottom Then
                            ' ユニットハウスの外形範囲の右側に配管する場合、すでに配管してあるユニットハウスの外形範囲の右端とする。
                            endShape_Right = Me._ouRangeRect.Right
                        End If


                        ' X is capped at 200 * CanvasBlockCount_X - _returnOffset3 so the turn
                        ' stays within the canvas width. With 10 blocks, for example, the cap is
                        ' 2000 - _returnOffset3 even when the block right plus _returnOffset10 is
                        ' larger.
                        Dim sv5 As New SdoPoint( _
                                Math.Min(endShape_Right + _returnOffset10, _
                                         200 * Me._ts.CanvasBlockCount_X - _returnOffset3), _
                                r.Top - _returnOffset3)
                        ConnectVertices(other, sv5)

                        '一段下の高さ
                        Dim sv6 As New SdoPoint(sv5.X, 0.0)

                        '内部範囲機器水平配管
                        Dim corrY As Double = 0.0
                        ' This loop picks, among rows with a smaller corrected Y than this
                        ' shape's, the one nearest to it, and keeps that row's raw pin Y. Again,
                        ' 0.0 means none was found.
                        For Each endS In endShapeList
                            '対象機器グループ内に水平都合より有利な機器があるかどうか調べる
                            If Me.GetCorrectCoordinate(endS.Pin.Y, False) < Me.GetCorrectCoordinate(endShape.Pin.Y, False) Then
                                '非対象機器グループの上段より有利な機器があるかどうか調べる
                                If corrY = 0.0 OrElse _
                                    Me.GetCorrectCoordinate(endS.Pin.Y, False) > Me.GetCorrectCoordinate(corrY, False) Then
                                    'その部品をセット
                                    corrY = endS.Pin.Y
                                End If
                            End If
                        Next

                        ' With no such row, sv6 sits 220 past the inner range bottom, which is one
                        ' 200 block plus 20. Otherwise it is the corrected coordinate of that row,
                        ' from GetCorrectCoordinate with True, plus 20.
                        If corrY = 0.0 Then
                            '対象機器下段より有利な機器がない場合、ＹはIURange_Bottom + 220
                            sv6.Y = Me._iuRangeRect.Bottom + 200 + 20
                        Else
                            '対象機器下端より有利な機器がある場合、機器Ｙ座標に１段の高さを足す
                            sv6.Y = Me.GetCorrectCoordinate(corrY, True) + 20
                        End If
                        ' The start point equals sv5, so this is a vertical run along sv5.X from
                        ' the stub height to sv6.Y.
                        Me.ConnectVertices(New SdoPoint(sv5.X, r.Top - _returnOffset3), _
                                           sv6) '機器下段への配管

                        Dim sv7 As New SdoPoint(0.0, sv6.Y)
                        Dim ex As Single = Me._iuRangeRect.Right
                        Dim ey As Single = sv6.Y - _returnOffset10 - 20
                        Dim sx As Single = 0.0
                        ' This scans the row at ey (sv6.Y less _returnOffset10 and 20) for shapes
                        ' whose X is not past the inner range's right edge. Because ex drops to
                        ' each match, the final ex is the leftmost such X, and sx is that shape's
                        ' block left, or 0 when nothing matches.
                        For Each endS In endShapeList
                            If Me.GetCorrectCoordinate(endS.Pin.Y, False) = Me.GetCorrectCoordinate(ey, False) Then
                                If endS.Pin.X <= ex Then
                                    ex = endS.Pin.X
                                    sx = GetBlockRect(endS.Pin).Left
                                End If
                            End If
                        Next


                        ' Two offset rules apply. When reversed and that block starts exactly at
                        ' the inner left edge, sv7.X is sx less _returnOffset5, floored at
                        ' _returnOffset3. Otherwise it is sx less _returnOffset6, floored at 0;
                        ' for example, sx 0 gives sv7.X 0.
                        If reversed AndAlso sx = _iuRangeRect.Left Then 'P0125対応
                            sv7.X = Math.Max(sx - _returnOffset5, _returnOffset3)
                        Else
                            sv7.X = Math.Max(sx - _returnOffset6, 0.0)
                        End If

                        ' The horizontal is skipped when sv6 and sv7 share X, so no zero-length
                        ' segment is created.
                        If sv6.X <> sv7.X Then
                            '戻り管機器横への配管が重なっている場合、配管作成はしない
                            Me.ConnectVertices(sv6, sv7)
                        End If

                        ' This is a vertical riser at sv7.X, ending 20 plus _returnOffset3 short
                        ' of sv7.Y.
                        Me.ConnectVertices(sv7, New SdoPoint(sv7.X, sv7.Y - 20 - _returnOffset3))

                        Dim sx_ As Single = sv7.X
                        Dim sy_ As Single = 0.0
                        ' ey_ is the height of the final horizontal feed, _returnOffset5 away from
                        ' sv7.Y. sy_ below is assigned an X value.
                        Dim ey_ As Single = sv7.Y - _returnOffset5


                        'P0125対応.Start
                        Dim tmpExX As Double = -300.0

                        ' This loop finds the smallest pin X among shapes whose block top equals
                        ' sv7.Y - 20, with -300 meaning none was found. The last horizontal is
                        ' drawn only when such a shape exists.
                        For Each endS As SdoImageShape In endShapeList
                            Dim sr As GlobalModule.SdoRectangle = GlobalModule.GetBlockRect(endS.Pin)

                            'P0125対応. FromStart To End
                            If sr.Top = sv7.Y - 20.0 Then
                                If tmpExX = -300.0 Then
                                    tmpExX = endS.Pin.X
                                Else
                                    If endS.Pin.X < tmpExX Then
                                        tmpExX = endS.Pin.X
                                    End If
                                End If
                            End If
                        Next

                        ' 配管対象の機器がある場合は、配管処理をする
                        If tmpExX <> -300.0 Then
                            sy_ = tmpExX

                            ' No segment is drawn when the row's leftmost pin already lies at
                            ' sv7.X.
                            If sx_ <> sy_ Then
                                '戻り管機器横への配管が重なっている場合、配管作成はしない
                                ConnectVertices(New SdoPoint(sx_, ey_), New SdoPoint(sy_, ey_))
                            End If
                        End If
                        'P0125対応.End
                    Else
                        'グループ内の機器を通過しない公算の高い経路で等を横断する場合
                        Me.ConnectVertices(other, New SdoPoint(corrX, r.Top - _returnOffset3))
                    End If
                End If
            Next

        End If


    End Sub

    ''' <summary>
    ''' 2way両流路のAutoTubing。
    ''' </summary>
    ''' <param name="startShape"></param>
    ''' <param name="endShapeList"></param>
    ''' <remarks></remarks>
    Private Sub BasicAutoTubing_2Way_Branched( _
                                       ByVal startShape As SdoImageShape _
                                  , ByVal endShapeList As List(Of SdoImageShape))

        ' Pin.X および Pin.Y 座標が同じものが複数ある場合、なにもしない
        Dim msg As String = ""

        ' This is the same start-versus-end overlap test as in BasicAutoTubing_2Way, but it runs
        ' unconditionally because this routine has no row-end precondition.
        Dim startShapeY As Integer = CInt(startShape.Pin.Y \ 200)
        For Each target In endShapeList
            If startShape.Pin.X = target.Pin.X _
                AndAlso CInt(target.Pin.Y \ 200) = startShapeY Then

                '同じ位置に追加する戻り管は作成できません
                If TypeOf (startShape.Tag) Is Riser Then
                    msg = ResourceUtility.GetInstance().GetString("D0055M0026")
                Else
                    msg = ResourceUtility.GetInstance().GetString("D0055M0006")
                End If

                MessageBox.Show(msg, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Exit Sub
            End If
        Next

        ' Pin座標が重なっている機器がある場合、警告を表示して終了
        For Each shape In endShapeList
            For Each target In endShapeList
                ' Each end shape is compared only with the shapes before it in the list. On a
                ' match the routine exits before any tubing is cleared.
                If shape Is target Then
                    Exit For
                End If
                If shape.Pin.X = target.Pin.X Then
                    Dim shapeY As Integer = CInt(shape.Pin.Y \ 200)
                    Dim targetY As Integer = CInt(target.Pin.Y \ 200)
                    If shapeY = targetY Then

                        ' 設置場所が重なっている機器が存在します。配管作成を中止します。
                        msg = ResourceUtility.GetInstance.GetString("D0055M0025")
                        MessageBox.Show(msg, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Warning)

                        Exit Sub
                    End If
                End If
            Next
        Next

        '管の作成と配管オブジェクトの生成処理を開始します。
        Me._ts.ClearTubingObjects(False)

        Dim isHasReturnPipe As Boolean = True ' 外形範囲下側、外形範囲左側
        'コードの流れ、動作等は将来の改変（配管機を仮定）に対応しやすくするためそのままとする。

        Dim left As Double = -1
        Dim right As Double = 0
        ' This loop takes the smallest left edge over all shape rectangles, with -1 meaning not
        ' set yet. returnLeft below is _returnOffset3 left of that minimum, except that a minimum
        ' of exactly 0 is used as it is; for example, lefts 400 and 800 give 400 - _returnOffset3.
        For Each endShape As SdoImageShape In endShapeList
            Dim r = GetShapeRectangle(endShape)
            If left = -1 Then
                left = r.Left
            Else
                left = Math.Min(left, r.Left)
            End If
            right = Math.Max(right, r.Right)
        Next

        ' 戻り用の配管水平線から X座標（Left）の最小値
        Dim returnLeft As Double = If(left = 0, left, left - _returnOffset3)

        ' Ｙ座標の座標調整	戻り配管高さ - 20 
        Dim adjY As Integer = 20
        '戻り配管高さの差分
        If Me._ts.OperationMode = OperationModeKeys.Quotation Then
            ' adjY is subtracted from each rectangle top to give the row height. In Quotation
            ' mode, with a 3-way division and an FS unit other than NONE or the two multiport
            ' kinds, it becomes -200. A top of 600 then gives a row height of 800 instead of 580.
            If Me._ts.SystemDivision.Is3way AndAlso Me._ts.UseFsUnit <> UseFsUnits.NONE AndAlso _
                                                Me._ts.UseFsUnit <> UseFsUnits.Multiport_UVseries AndAlso _
                                                Me._ts.UseFsUnit <> UseFsUnits.Multiport_Useries Then
                adjY = -200
            End If
        End If
        'シェイプ位置のY座標でグループ化したリスト
        'グループ化したシェイプにはY座標と各系統交点座標をキーとし、シェイプ枠をバリューとする。
        Dim shapes As New SortedList(Of Double, SortedList(Of Double, SdoImageShape))

        ' Each shape gets a vertical stub from its pin to the row height and is filed under its
        ' rectangle top, then its pin X. Both SortedLists keep keys ascending, so later loops walk
        ' rows by Y and shapes by X.
        For Each shape As SdoImageShape In endShapeList

            Dim r = GetShapeRectangle(shape)

            ConnectVertices(shape.Pin, New SdoPoint( _
                shape.Pin.X, _
                r.Top - adjY _
                ))

            If Not shapes.ContainsKey(r.Top) Then
                shapes.Add(r.Top, New SortedList(Of Double, SdoImageShape))
            End If
            ' A second shape with the same top and pin X still gets a stub but is not filed, so it
            ' gets no horizontal link of its own.
            If Not shapes(r.Top).ContainsKey(shape.Pin.X) Then
                shapes(r.Top).Add(shape.Pin.X, shape)
            End If
        Next


        ' 同一段に位置する機器群の戻り配管	↑の配管	[Y座標] 毎にループ
        For Each kv As KeyValuePair(Of Double, SortedList(Of Double, SdoImageShape)) In shapes
            ' An X of 0 means no shape in this row has been visited yet. Each later shape is
            ' linked from the previous shape's X, so a row at X 400, 800 and 1200 gets runs
            ' 400-800 and 800-1200.
            Dim vertexYresult = New SdoPoint(0, kv.Key - adjY)
            For Each kvShape As KeyValuePair(Of Double, SdoImageShape) In kv.Value
                If isHasReturnPipe Then

                    '	最初のｼｪｲﾌﾟ	戻り線の配管	シェイプ枠上部基準	シェイプ枠の上部 X場所 戻り接続点へ

                    '↑の配管の先端（入り口の座標が同じでない）	[Y座標] 		、X座標値の小さい交点のX座標から戻り線配管との接続点[X,Y]へ配管
                    If kvShape.Equals(kv.Value.First) Then
                        ' The lowest-X shape of each row also runs horizontally to returnLeft,
                        ' which joins the row to the trunk.
                        ConnectVertices( _
                                        New SdoPoint(kvShape.Key, kv.Key - adjY), _
                                        New SdoPoint(returnLeft, kv.Key - adjY) _
                                        )
                    End If
                Else
                    '	戻り系統がない場合	最後のシェイプ				'戻り配管高さの差分
                    '  上記高さにおける最大X座標（Right）と現在のシェイプのX座標から戻り線接続点[X,Y]へ配管
                    If kvShape.Equals(kv.Value.Last) Then
                        ConnectVertices(New SdoPoint(kvShape.Key, kv.Key - adjY), New SdoPoint(returnLeft, kv.Key - adjY))
                    End If
                End If

                'シェイプの枠 Right から X座標 ＆ 	Y座標	の位置へ、直角に配管する。（index #0 以外のシェイプ）	L字に折れ曲がる。

                '	各系統交点のX座標リストに交点がある場合
                '	直前の交点から現在の交点へ横線配管

                '	その他	横線配管せず	スキップする
                If vertexYresult.X <> 0 Then
                    ConnectVertices(vertexYresult, New SdoPoint(kvShape.Key, kv.Key - adjY))
                End If
                '	シェイプの各系統交点のX座標を保存（次ループ用保存）
                vertexYresult.X = kvShape.Key
            Next
        Next

        ' This draws the vertical trunk along returnLeft from the first row height to the last. It
        ' needs at least one end shape, because First and Last throw on an empty list. With a
        ' single row, both ends coincide.
        ConnectVertices( _
            New SdoPoint( _
                returnLeft, _
                shapes.First.Key - adjY _
                ), _
            New SdoPoint( _
                returnLeft, _
                shapes.Last.Key - adjY _
                ) _
        )

        '	戻り用配管準備	（親元へのループ配管準備）	↑の戻り線配管の開始【Y座標】	親元【スタートシェイプ】の枠再計算
        ' START: 親元への戻り用配管準備
        ' スタートシェイプの枠再計算
        Dim startRect As GlobalModule.SdoRectangle = GetShapeRectangle(startShape)
        '親元への入り口座標（Y座標は親元の枠下部より配管幅(定数)の大きい座標）
        Dim returnStartYp As New SdoPoint( _
            startShape.Pin.X, _
            startRect.Bottom + _branchWidth _
            )
        '親元の出口から親元への入り口の配管
        ConnectVertices(startShape.Pin, returnStartYp)

        '返し配管の始点となるシェイプ座標
        '	出口のX座標から配管幅での始点(returnStartYp)の X座標へ戻り線をY座標(returnStartYp)で配管
        Dim prevVertexX As New SdoPoint(returnLeft, returnStartYp.Y)
        ' The return runs horizontally, at _branchWidth past the start rectangle's bottom, from
        ' the start pin's X to the trunk's X.
        ConnectVertices(returnStartYp, prevVertexX)
        ' When the start pin Y is beyond the last row key or before the first, the trunk is
        ' extended vertically to that row's height. When it lies between the first and last keys,
        ' no extra vertical is drawn.
        If startShape.Pin.Y > shapes.Last.Key Then
            ConnectVertices(prevVertexX, New SdoPoint(returnLeft, shapes.Last.Key - adjY))
        ElseIf startShape.Pin.Y < shapes.First.Key Then
            ConnectVertices(prevVertexX, New SdoPoint(returnLeft, shapes.First.Key - adjY))
        End If
        ' END: 親元への戻り用配管準備
    End Sub

End Class
