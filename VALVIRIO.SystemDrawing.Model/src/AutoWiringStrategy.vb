' Works out, for each floor in ascending elevation order, which riser pins the piping drawing
' starts at, ends at and continues through up and down. A first pass builds one FloorPositionParam
' per floor, recording position flags and the middle-riser count. A second pass fixes the floor
' that holds the outdoor unit, or the lowest floor when there is none. From that base it walks
' upward and then downward. upPos and downPos carry the chosen pin from each floor to the next, so
' the floors' risers line up. Any floor without a usable riser makes the whole result Nothing.
Imports Belnedex.DrawingObjects

Partial Public Class AutoWiring

    ''' <summary>
    ''' 床ごとのリザー、アウトドアの接続方向を解析します。
    ''' 作図の向きを定めます。
    ''' </summary>
    ''' <returns>床ごとのリザー、アウトドア接続方向</returns>
    Protected Function AnalyzeRiserPosListForSeparateFloor() As FloorPositionParam()

        ' A VB array bound is the upper index, so this holds Floors.Count + 1 slots; the loop
        ' fills indices 0 to Count - 1.
        Dim ret(_ts.Floors.Count) As FloorPositionParam

        ' After this sort, index 0 is the lowest floor and index Count - 1 is the top one; every
        ' later loop relies on that order.
        Dim fPosInfoList = _ts.Floors.OrderBy(Function(row) row.Elevation)
        ' Pins handed from one floor to the next: upPos feeds the floor above and downPos feeds
        ' the floor below.
        Dim upPos = Nothing
        Dim downPos = Nothing
        Dim i = 0
        ' Stays -1 when no floor holds the outdoor unit, which selects the lowest-floor-based
        ' branch further down.
        Dim outdoorIn = -1
        For Each floor In fPosInfoList

            Dim floorPositionParam = New FloorPositionParam
            floorPositionParam._floorKey = floor.Key
            floorPositionParam._floorIndex = i

            ' Only the first outdoor unit is considered; -1 is used when there is none.
            Dim outKey = If(_ts.OutdoorUnits.Count >= 1,
                        _ts.OutdoorUnits.First.FloorKey, -1)
            floorPositionParam._setOutdoorUnit =
                (outKey = floor.Key)
            ' With a single floor, i = 0 is both top and lowest, so both flags are true.
            floorPositionParam._topFloor =
                (i = _ts.Floors.Count - 1)

            floorPositionParam._lowestFloor = (i = 0)

            If floorPositionParam._setOutdoorUnit Then
                ' The outdoor unit's pin is the start point on its floor, with key 0 in place of a
                ' riser key.
                floorPositionParam.SetStartParam(_ts.OutdoorUnits.First.Shape.Pin, 0)
                outdoorIn = i
            End If

            Dim risers = _ts.Risers.Where(
                Function(row) row.FloorKey = floor.Key)
            For Each rise In risers
                If (rise.Type = RISER_TYPE_ENUM.Middle) Then
                    ' Used later to choose a shared middle riser on the outdoor floor.
                    floorPositionParam._middleRiserNum += 1
                End If
            Next

            ret(i) = floorPositionParam
            i += 1
        Next

        If (outdoorIn >= 0) Then
            '屋外ユニットがあれば、Outを基点として上下に伸びる配管群に対しInOut設定

            For i = outdoorIn To outdoorIn

                ' This loop runs once, for the outdoor floor only, and sets the pins the up and
                ' down walks begin from.
                Dim risers = _ts.Risers.Where(
                    Function(row) row.FloorKey = ret(i)._floorKey)

                ' Returning here discards every floor already filled in; callers receive Nothing.
                If (risers Is Nothing OrElse risers.Count <= 0) Then
                    Return Nothing
                End If

                ' The top branch wins on a single floor. Only downPos is set, which is enough
                ' because no floor lies above.
                If (ret(i)._topFloor) Then
                    ' The riser with the smallest Y is taken, and the larger X breaks ties. For
                    ' example, pins (10,5), (20,5) and (15,3) give (15,3); (10,5) and (20,5) alone
                    ' give (20,5).
                    Dim downCands = risers.
                        OrderBy(Function(n) n.Shape.Pin.Y).
                        ThenByDescending(Function(n) n.Shape.Pin.X)

                    ret(i).SetEndParam(downCands.First.Shape.Pin, downCands.First.Key)

                    downPos = downCands.First.Shape.Pin
                ElseIf (ret(i)._lowestFloor) Then
                    Dim upCands = risers.
                        OrderBy(Function(n) n.Shape.Pin.Y).
                        ThenByDescending(Function(n) n.Shape.Pin.X)

                    ret(i).SetEndParam(upCands.First.Shape.Pin, upCands.First.Key)

                    upPos = upCands.First.Shape.Pin
                ElseIf (ret(i)._middleRiserNum >= 1) Then
                    Dim middleCands = risers.Where(
                        Function(n) n.Type = RISER_TYPE_ENUM.Middle).
                        OrderBy(Function(n) n.Shape.Pin.Y).
                        ThenByDescending(Function(n) n.Shape.Pin.X)

                    ret(i).SetEndParam(middleCands.First.Shape.Pin, middleCands.First.Key)

                    upPos = middleCands.First.Shape.Pin
                    downPos = middleCands.First.Shape.Pin
                    ret(i)._useMiddleRiser = True
                Else
                    ' With no middle riser, the Rise riser leads upward and the Descent riser
                    ' leads downward, so the floor uses two risers.
                    Dim upCands = risers.Where(
                        Function(n) n.Type = RISER_TYPE_ENUM.Rise).
                        OrderBy(Function(n) n.Shape.Pin.Y).
                        ThenByDescending(Function(n) n.Shape.Pin.X)

                    ret(i).SetUpParam(upCands.First.Shape.Pin, upCands.First.Key)

                    Dim downCands = risers.Where(
                        Function(n) n.Type = RISER_TYPE_ENUM.Descent).
                        OrderBy(Function(n) n.Shape.Pin.Y).
                        ThenByDescending(Function(n) n.Shape.Pin.X)

                    ret(i).SetDownParam(downCands.First.Shape.Pin, downCands.First.Key)

                    upPos = upCands.First.Shape.Pin
                    downPos = downCands.First.Shape.Pin
                    ret(i)._useTwoRiserFloor = True
                End If

            Next

            ' Walks upward from the floor above the outdoor floor. With three floors and the
            ' outdoor unit on index 1, only i = 2 runs here.
            For i = outdoorIn + 1 To _ts.Floors.Count - 1

                Dim risers = _ts.Risers.Where(
                    Function(row) row.FloorKey = ret(i)._floorKey)

                If (risers Is Nothing OrElse risers.Count <= 0) Then
                    Return Nothing
                End If

                ' If no riser matches IsDefinedFloor, any Middle or Descent riser is taken
                ' instead, since either can receive piping from the floor below.
                Dim same = risers.Where(AddressOf ret(i).IsDefinedFloor)

                If (same.Count = 0) Then
                    Dim create = risers.Where(
                        Function(row) row.Type = RISER_TYPE_ENUM.Middle OrElse
                                      row.Type = RISER_TYPE_ENUM.Descent)

                    If (create.Count = 0) Then
                        Return Nothing
                    End If

                    same = create
                End If

                '上の階と接続するリザーに合わせる
                ret(i).SetStartParam(upPos, same.First.Key)
                ' The floor below's upPos is used as this floor's start and down point, so the
                ' vertical run stays on one pin.
                ret(i).SetDownParam(upPos, same.First.Key)

                '中間リザーがあれば優先して接続
                If (same.First.Type = RISER_TYPE_ENUM.Middle) Then
                    ' upPos is left unchanged, so the floor above continues from the same pin
                    ' through this middle riser.
                    ret(i)._useMiddleRiser = True
                    ret(i).SetUpParam(upPos, same.First.Key)
                Else
                    ' The top floor has nothing above it, so it gets no up point and upPos is not
                    ' advanced.
                    If (ret(i)._topFloor = False) Then
                        ' Middle risers are candidates here too, with the same smallest-Y,
                        ' larger-X ordering as the base floor.
                        Dim upCands = risers.Where(
                            Function(n) n.Type = RISER_TYPE_ENUM.Rise OrElse
                                        n.Type = RISER_TYPE_ENUM.Middle).
                    OrderBy(Function(n) n.Shape.Pin.Y).
                    ThenByDescending(Function(n) n.Shape.Pin.X)

                        If (upCands.Count = 0) Then
                            Return Nothing
                        End If

                        '上昇が無ければ一番手前のリザーを上階の始点とする
                        '降下であれば中間を優先するので降下リザーの場合,
                        '中間リザーが無いので降下リザーになる
                        ret(i).SetEndParam(upCands.First.Shape.Pin, upCands.First.Key)

                        '一番手前のリザーを上階の開始点とするように
                        'リザーを入れ替える
                        ret(i).SetUpParam(upCands.First.Shape.Pin, upCands.First.Key)

                        ' Hands the new pin to the next floor up.
                        upPos = upCands.First.Shape.Pin
                    End If
                End If

            Next

            ' Mirror of the upward walk, going from the outdoor floor down to index 0 and carrying
            ' downPos.
            For i = outdoorIn - 1 To 0 Step -1

                Dim risers = _ts.Risers.Where(
                    Function(row) row.FloorKey = ret(i)._floorKey)

                If (risers Is Nothing OrElse risers.Count <= 0) Then
                    Return Nothing
                End If

                Dim same = risers.Where(AddressOf ret(i).IsDefinedFloor)

                If (same.Count = 0) Then
                    ' Rise or Middle risers can receive piping from the floor above.
                    Dim create = risers.Where(
                        Function(row) row.Type = RISER_TYPE_ENUM.Middle OrElse
                                      row.Type = RISER_TYPE_ENUM.Rise)

                    If (create.Count = 0) Then
                        Return Nothing
                    End If

                    same = create
                End If

                '下の階と接続するリザーに合わせる
                ret(i).SetStartParam(downPos, same.First.Key)
                ' The floor above's downPos becomes this floor's start and up point.
                ret(i).SetUpParam(downPos, same.First.Key)

                '中間リザーがあれば優先して接続
                If (same.First.Type = RISER_TYPE_ENUM.Middle) Then
                    ret(i)._useMiddleRiser = True
                    ' downPos is left unchanged, so the floor below stays on the same middle-riser
                    ' pin.
                    ret(i).SetDownParam(downPos, same.First.Key)
                Else
                    ' The lowest floor has nothing below it, so it gets no down point.
                    If (ret(i)._lowestFloor = False) Then
                        Dim downCands = risers.Where(
                            Function(n) n.Type = RISER_TYPE_ENUM.Descent OrElse
                                        n.Type = RISER_TYPE_ENUM.Middle).
                    OrderBy(Function(n) n.Shape.Pin.Y).
                    ThenByDescending(Function(n) n.Shape.Pin.X)

                        If (downCands.Count = 0) Then
                            Return Nothing
                        End If

                        '一番手前のリザーを末尾にし開始点とするように
                        'リザーを入れ替える
                        ret(i).SetEndParam(downCands.First.Shape.Pin, downCands.First.Key)
                        ret(i).SetDownParam(downCands.First.Shape.Pin, downCands.First.Key)

                        ' Hands the new pin to the next floor down.
                        downPos = downCands.First.Shape.Pin
                    End If
                End If
            Next
        Else

            ' With no outdoor unit, floor 0 is the base. It gets an end point but no start point,
            ' and the run always goes upward.
            For i = 0 To 0

                Dim risers = _ts.Risers.Where(
                    Function(row) row.FloorKey = ret(i)._floorKey)

                If (risers Is Nothing OrElse risers.Count <= 0) Then
                    Return Nothing
                End If

                ' Riser type is ignored here, and the same smallest-Y, larger-X rule picks the
                ' first pin.
                Dim upDirect = risers.
                    OrderBy(Function(n) n.Shape.Pin.Y).
                    ThenByDescending(Function(n) n.Shape.Pin.X).First

                ret(i).SetEndParam(upDirect.Shape.Pin, upDirect.Key)

                upPos = upDirect.Shape.Pin
            Next

            ' The same upward walk as above, starting from floor 1 and using the upPos taken from
            ' floor 0.
            For i = 1 To _ts.Floors.Count - 1

                Dim risers = _ts.Risers.Where(
                    Function(row) row.FloorKey = ret(i)._floorKey)

                If (risers Is Nothing OrElse risers.Count <= 0) Then
                    Return Nothing
                End If

                Dim same = risers.Where(AddressOf ret(i).IsDefinedFloor)

                If (same.Count = 0) Then
                    Dim create = risers.Where(
Function(row) row.Type = RISER_TYPE_ENUM.Middle OrElse
          row.Type = RISER_TYPE_ENUM.Descent)

                    If (create.Count = 0) Then
                        Return Nothing
                    End If

                    same = create
                End If

                '上の階と接続するリザーに合わせる
                ret(i).SetStartParam(upPos, same.First.Key)
                ret(i).SetDownParam(upPos, same.First.Key)

                '中間リザーがあれば優先して接続
                If (same.First.Type = RISER_TYPE_ENUM.Middle) Then
                    ret(i)._useMiddleRiser = True
                    ret(i).SetUpParam(upPos, same.First.Key)
                Else
                    If (ret(i)._topFloor = False) Then
                        Dim upCands = risers.Where(
                            Function(n) n.Type = RISER_TYPE_ENUM.Rise OrElse
                                        n.Type = RISER_TYPE_ENUM.Middle).
                    OrderBy(Function(n) n.Shape.Pin.Y).
                    ThenByDescending(Function(n) n.Shape.Pin.X)

                        If (upCands.Count = 0) Then
                            Return Nothing
                        End If

                        '上昇が無ければ一番手前のリザーを上階の始点とする
                        '降下であれば中間を優先するので降下リザーの場合,
                        '中間リザーが無いので降下リザーになる
                        ret(i).SetEndParam(upCands.First.Shape.Pin, upCands.First.Key)

                        '一番手前のリザーを上階の開始点とするように
                        'リザーを入れ替える
                        ret(i).SetUpParam(upCands.First.Shape.Pin, upCands.First.Key)

                        upPos = upCands.First.Shape.Pin
                    End If
                End If

            Next

        End If

        ' Reached only if every floor found a usable riser.
        Return ret

    End Function

End Class
