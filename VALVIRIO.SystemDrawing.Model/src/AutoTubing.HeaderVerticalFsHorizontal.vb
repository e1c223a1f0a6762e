' Draws refrigerant pipes automatically between a header joint or flow selector and the indoor
' units it serves. FlowSelectorAutoTubing collects the selected flow selector and indoor units
' from the page selection. It sorts the units by pin X or pin Y and hands them to a routine for
' that direction; HeaderJointAutoTubing_Vertical does the same layout for a header joint given its
' X-sorted units. Each routine measures the units' block bounds and counts how many units lie
' before, on or past their assigned port. It then rejects an overlapping or too-tight layout with
' a warning, and only after that deletes the old pipes and adds new polylines through _ts. Ports
' are the connector's function points from index 2 onward; points 0 and 1 never get a branch.
Imports System.Windows.Forms
Imports Belnedex.DrawingObjects
Imports MultiLanguageUtility

Partial Public Class AutoTubing
    ''' <summary>
    ''' 冷媒配管で挨拶オフセットの基本値
    ''' </summary>
    ''' <remarks>元々は10(Offset)だったが、配管を1cmちかづけたので100に変更</remarks>

#Region "ヘッダジョイント冷媒自動配管処理"

    ''' <summary>
    ''' ヘッダージョイント冷媒自動配(上下)
    ''' </summary>
    ''' <param name="hj"></param>
    ''' <returns></returns>
    ''' <remarks>参考　20200402 ヘッダジョイント冷媒自動配管処理を追加</remarks>
    Private Function HeaderJointAutoTubing_Vertical(ByVal hj As HeaderJoint, ByVal iuX As SortedList(Of Double, IndoorUnit)) As Boolean
        ' Sentinels for a running bounding box: the loop only lowers Left and Bottom and only
        ' raises Top and Right, so the first unit's block rectangle replaces them. Top is kept as
        ' the largest value seen and Bottom as the smallest.
        Dim rowRect As New SdoRectangle(Double.MaxValue, 0, 0, Double.MaxValue)
        ' maxY and minY track the unit pins, not their block edges. They are compared with the
        ' header pin to find a header on the wrong side of the row.
        Dim maxY As Double = 0
        Dim minY As Double = Double.MaxValue

        For Each iu As IndoorUnit In iuX.Values
            Dim rect As SdoRectangle = GetBlockRect(iu.Shape.Pin)
            If rect.Left < rowRect.Left Then rowRect.Left = rect.Left
            If rect.Top > rowRect.Top Then rowRect.Top = rect.Top
            If rect.Right > rowRect.Right Then rowRect.Right = rect.Right
            If rect.Bottom < rowRect.Bottom Then rowRect.Bottom = rect.Bottom
            If iu.Shape.Pin.Y > maxY Then maxY = iu.Shape.Pin.Y
            If iu.Shape.Pin.Y < minY Then minY = iu.Shape.Pin.Y
        Next
        Dim leftCount As Integer = 0
        Dim rightCount As Integer = 0
        ' Classifies each unit against the port it will be wired to. With down, the X-sorted units
        ' map to ports 2, 3, 4... in order; with up the mapping is reversed. For example, 4 units
        ' facing up use ports 5, 4, 3, 2 for i = 0..3. A unit exactly at its port's X goes into
        ' rightCount and one left of it into leftCount; the remainder lie to the right.
        For i As Integer = 0 To iuX.Count - 1
            If hj.Direction = HeaderJointDirectionKeys.[down] Then
                If hj.Shape.FunctionPoints(i + 2).Location.IdenticalX(iuX.Values(i).Shape.Pin.X) Then
                    rightCount += 1
                ElseIf iuX.Values(i).Shape.Pin.X < hj.Shape.FunctionPoints(i + 2).Location.X Then
                    leftCount += 1
                End If
            Else

                If hj.Shape.FunctionPoints(iuX.Count + 1 - i).Location.IdenticalX(iuX.Values(i).Shape.Pin.X) Then
                    rightCount += 1
                ElseIf iuX.Values(i).Shape.Pin.X < hj.Shape.FunctionPoints(iuX.Count + 1 - i).Location.X Then
                    leftCount += 1
                End If
            End If
        Next

        ' For down, the header pin Y must be at least maxY; for up, at most minY. Otherwise the
        ' vertical runs would cross the units, so the routine stops before anything is deleted.
        If (hj.Shape.Pin.Y < maxY AndAlso hj.Direction = HeaderJointDirectionKeys.[down]) Then
            MessageBox.Show(ResourceUtility.GetInstance().GetString("D0055M0015"), Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Warning) '要素の重なりによる配管不能は禁止
            Return False
        End If
        If (hj.Shape.Pin.Y > minY AndAlso hj.Direction = HeaderJointDirectionKeys.up) Then
            MessageBox.Show(ResourceUtility.GetInstance().GetString("D0055M0016"), Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Warning) '要素の重なりによる配管不能は禁止
            Return False
        End If

        ' baseCnt is the larger of the left group and the right group (units neither aligned nor
        ' on the left), since each group stacks its own 20-unit lanes. Example: 2 left, 1 aligned
        ' and 3 right gives baseCnt 3 and fmin 20*3-10 = 50.
        Dim baseCnt As Integer = Math.Max(leftCount, iuX.Count - leftCount - rightCount) '直線上に並んだ空調機の数
        Dim vDist As Double = hj.Shape.Pin.Y '縦に伸ばす距離(プラスで上に伸び、マイナスで下に伸びる)
        Dim fmin As Double = 20 * baseCnt - 10 '基準位置からの最小距離

        ' vDist becomes the gap between the header's near edge (pin Y minus or plus half its
        ' height) and the nearest unit pin pushed out by _returnOffset10. Example for down with
        ' pin Y 200, height 20 and maxY 120: 200 - 10 - (120 + _returnOffset10) = 70 -
        ' _returnOffset10, which must reach fmin.
        If hj.Direction = HeaderJointDirectionKeys.[down] Then
            vDist = vDist - hj.Shape.Height / 2 - (maxY + _returnOffset10)
        ElseIf hj.Direction = HeaderJointDirectionKeys.up Then
            vDist = minY - _returnOffset10 - (vDist + hj.Shape.Height / 2)
        End If
        If vDist < fmin Then
            MessageBox.Show(ResourceUtility.GetInstance().GetString("D0055M0014"), Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Warning) '間隔が狭すぎた場合は冷媒配管不能
            Return False
        End If
        '既存の冷媒配管を消す
        For Each iu As IndoorUnit In iuX.Values
            ' Only the first incoming item of each unit is treated as its current pipe. Its
            ' polyline, size label, label lead line and label comment are taken off the page and
            ' lists before the tube leaves _ts.Tubes, so no shape is left without its tube.
            If iu.InItems.Count > 0 AndAlso TypeOf iu.InItems.Item(0) Is Tube Then
                Dim tube As Tube = CType(iu.InItems.Item(0), Tube)
                If (tube.Shape IsNot Nothing) AndAlso _ts.SdoPage.Shapes.Contains(tube.Shape) Then
                    _ts.SdoPage.Shapes.Remove(tube.Shape, True)
                End If
                If tube.SizeText IsNot Nothing Then
                    If (tube.SizeText.Shape IsNot Nothing) AndAlso _ts.SdoPage.Shapes.Contains(tube.SizeText.Shape) Then
                        _ts.SdoPage.Shapes.Remove(tube.SizeText.Shape, True)
                        If Not tube.SizeText.LeadLine Is Nothing Then
                            _ts.SdoPage.Shapes.Remove(tube.SizeText.LeadLine, True)
                            tube.SizeText.LeadLine = Nothing
                        End If
                    End If
                    _ts.Comments.Remove(tube.SizeText)
                End If
                _ts.Tubes.Remove(tube)
            End If
        Next
        ' Runs only after every check has passed and the units' own pipes are gone, so a rejected
        ' layout leaves the drawing as it was.
        DeleteHeaderDownstreamPipes(hj)
        If (hj.Direction = HeaderJointDirectionKeys.[down]) Then
            '下側に接続されている空調機に対して手前から冷媒配管を作成する
            For i As Integer = 0 To iuX.Count - 1
                ' Each unit gets a new Tube whose Shape is a right-angle polyline tagged back to
                ' that tube, so the page shape and the model object can reach each other. The
                ' polyline is then initialised as a refrigerant pipe.
                Dim newTube As Tube = _ts.Tubes.Add()
                Dim polyline As SdoPolylineShape = _ts.SdoPage.Shapes.AddRightAnglePolylineShape(1)
                polyline.Tag = newTube
                newTube.Shape = polyline
                _ts.InitializeSpgSdoPolylineShape(polyline, InputModeTypes.冷媒配管, 0)

                'SdoPoint="90,185"
                '空調機に接続する処理
                polyline.Vertexes.Add(iuX.Values(i).Shape.Pin)

                'SdoPoint="90,170"
                '手前に移動する処理
                Dim leftOffset As SdoPoint
                ' Chooses the lane for the horizontal run beyond the row's Top edge, 20 per lane.
                ' Left-group units count lanes down from leftCount-1, so the leftmost unit takes
                ' the farthest lane and the runs nest without crossing; the remaining units start
                ' again at lane 0. Example with leftCount 2: i=0 gets Top+20 and i=1 gets Top.
                If i < leftCount Then
                    leftOffset = New SdoPoint(iuX.Values(i).Shape.Pin.X, rowRect.Top + 20 * (leftCount - i - 1))
                Else
                    leftOffset = New SdoPoint(iuX.Values(i).Shape.Pin.X, rowRect.Top + 20 * (i - leftCount))
                End If
                polyline.Vertexes.Add(leftOffset)

                ' Adds a horizontal jog only when the unit is not already at its port's X. For an
                ' aligned unit, leftCount is raised instead, so the next unit sees i equal to
                ' leftCount and restarts at lane 0. Continuing the example, an aligned unit at i=2
                ' makes leftCount 3, so i=3 uses lane 0 and i=4 uses lane 1.
                If Math.Abs(leftOffset.X - hj.Shape.FunctionPoints(i + 2).Location.X) > 0.0001 Then
                    leftOffset = New SdoPoint(hj.Shape.FunctionPoints(i + 2).Location.X, leftOffset.Y)
                    polyline.Vertexes.Add(leftOffset)
                Else
                    leftCount = leftCount + 1
                End If

                '基準位置(20 * i)に移動する処理 
                polyline.Vertexes.Add(leftOffset.X, hj.Shape.FunctionPoints(i + 2).Location.Y)
                ' The vertex added just above runs from the lane to the port's Y at the port's X,
                ' closing the branch; Refresh follows once all vertices of this tube are in place.
                polyline.Refresh()
            Next
        ElseIf (hj.Direction = HeaderJointDirectionKeys.up) Then
            '上側に接続されている空調機に対して手前から冷媒配管を作成する
            For i As Integer = 0 To iuX.Count - 1
                Dim newTube As Tube = _ts.Tubes.Add()
                Dim polyline As SdoPolylineShape = _ts.SdoPage.Shapes.AddRightAnglePolylineShape(1)
                polyline.Tag = newTube
                newTube.Shape = polyline
                _ts.InitializeSpgSdoPolylineShape(polyline, InputModeTypes.冷媒配管, 0)

                '空調機に接続する処理
                polyline.Vertexes.Add(iuX.Values(i).Shape.Pin)

                'SdoPoint="90,170"
                '手前に移動する処理
                Dim rightOffset As SdoPoint
                ' Mirror of the down case: lanes lie past the row's Bottom edge at 20 per lane,
                ' and ports are taken in reverse order (Count+1-i), matching the classification
                ' loop.
                If i < leftCount Then
                    rightOffset = New SdoPoint(iuX.Values(i).Shape.Pin.X, rowRect.Bottom - 20 * (leftCount - i - 1))
                Else
                    rightOffset = New SdoPoint(iuX.Values(i).Shape.Pin.X, rowRect.Bottom - 20 * (i - leftCount))
                End If
                polyline.Vertexes.Add(rightOffset)

                '基準位置(20 * i)に移動する処理 
                If Math.Abs(rightOffset.X - hj.Shape.FunctionPoints(iuX.Count + 1 - i).Location.X) > 0.0001 Then
                    rightOffset = New SdoPoint(hj.Shape.FunctionPoints(iuX.Count + 1 - i).Location.X, rightOffset.Y)
                    polyline.Vertexes.Add(rightOffset)
                Else
                    leftCount = leftCount + 1
                End If
                ' Ends the branch at the port by running from the lane to the port's Y.
                polyline.Vertexes.Add(rightOffset.X, hj.Shape.FunctionPoints(iuX.Count + 1 - i).Location.Y)
                polyline.Refresh()
            Next
        End If
        ' Every False return comes before any shape is deleted, so reaching here means the old
        ' pipes were replaced.
        Return True
    End Function

#End Region

#Region "フローセレクタ冷媒自動配管処理"

    ''' <summary>
    '''　フローセレクタに接続されているフローセレクタ側の冷媒配管を削除
    ''' </summary>
    ''' <param name="fs"></param>
    ''' <remarks>参考　20200728 フローセレクタ冷媒自動追加対応</remarks>
    Public Sub DeleteFlowSelectorDownstreamPipes(ByVal fs As FlowSelector)
        ' Only function points from index 2 up are branch ports, so points 0 and 1 are skipped.
        ' For each port, any tube on the selector's floor with a vertex at that point is removed,
        ' together with its size label, lead line and label comment.
        For i As Integer = 0 To fs.Shape.FunctionPoints.Count - 1
            If i > 1 Then
                Dim pt As SdoPoint = fs.Shape.FunctionPoints(i).Location
                '接続中のすべてのスケルトン配管を削除する
                For c As Integer = _ts.Tubes.Count - 1 To 0 Step -1
                    ' The tube list is walked from the end, so removing an item does not shift the
                    ' indexes still to be visited.
                    Dim out_tube As Tube = _ts.Tubes.ItemAt(c)
                    If out_tube.FloorKey = fs.FloorKey AndAlso out_tube.Shape.Vertexes.Contains(pt, True) Then

                        ' A matching tube whose polyline is not on the page stays in _ts.Tubes;
                        ' removal in this pass depends on the shape being present.
                        If _ts.SdoPage.Shapes.Contains(out_tube.Shape) Then
                            _ts.SdoPage.Shapes.Remove(out_tube.Shape, True)
                            If Not out_tube.SizeText Is Nothing Then
                                If Not out_tube.SizeText.Shape Is Nothing Then
                                    If _ts.SdoPage.Shapes.Contains(out_tube.SizeText.Shape) Then
                                        _ts.SdoPage.Shapes.Remove(out_tube.SizeText.Shape, True)
                                        If Not out_tube.SizeText.LeadLine Is Nothing Then
                                            _ts.SdoPage.Shapes.Remove(out_tube.SizeText.LeadLine, True)
                                            out_tube.SizeText.LeadLine = Nothing
                                        End If
                                    End If
                                End If
                                '寸法テキスト情報をリストから除外
                                _ts.Comments.Remove(out_tube.SizeText)
                            End If

                            _ts.Tubes.Remove(out_tube)
                        End If
                    End If
                Next
            End If
        Next

        ' Second pass: each Tube among the selector's outgoing items is also removed. Unlike the
        ' port pass, such a tube leaves _ts.Tubes even when its shape is not on the page.
        Dim f_tube As Tube = Nothing
        If fs.OutItems.Count > 0 Then
            For b As Integer = 0 To fs.OutItems.Count - 1
                If Not fs.OutItems(b) Is Nothing Then
                    If TypeOf fs.OutItems(b) Is Tube Then
                        f_tube = TryCast(fs.OutItems(b), Tube)
                        If Not f_tube.Shape Is Nothing Then
                            If _ts.SdoPage.Shapes.Contains(f_tube.Shape) Then
                                _ts.SdoPage.Shapes.Remove(f_tube.Shape, True)
                            End If
                        End If
                        If Not f_tube.SizeText Is Nothing Then
                            If Not f_tube.SizeText.Shape Is Nothing Then
                                If _ts.SdoPage.Shapes.Contains(f_tube.SizeText.Shape) Then
                                    _ts.SdoPage.Shapes.Remove(f_tube.SizeText.Shape, True)
                                    If Not f_tube.SizeText.LeadLine Is Nothing Then
                                        _ts.SdoPage.Shapes.Remove(f_tube.SizeText.LeadLine, True)
                                        f_tube.SizeText.LeadLine = Nothing
                                    End If
                                End If
                            End If
                            '寸法テキスト情報をリストから除外
                            _ts.Comments.Remove(f_tube.SizeText)
                        End If
                        _ts.Tubes.Remove(f_tube)
                    End If
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' フローセレクタ冷媒自動配管処理
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks>参考　20200327 フローセレクタ冷媒自動配管処理フローの大枠を追加</remarks>
    Public Function FlowSelectorAutoTubing() As Boolean
        ' ret stays False on every early exit, so True reaches the caller only when a direction
        ' routine succeeded.
        Dim ret As Boolean = False
        Dim fs As FlowSelector = Nothing
        Dim fsCnt As Integer = 0
        Dim iuX As SortedList(Of Double, IndoorUnit) = New SortedList(Of Double, IndoorUnit)
        Dim iuY As SortedList(Of Double, IndoorUnit) = New SortedList(Of Double, IndoorUnit)
        Dim iuCnt As Integer = 0

        'フローセレクタ、室内機をそれぞれ探索する
        For Each shp As Belnedex.DrawingObjects.SdoShape In _ts.SdoPage.Selection
            ' Units are indexed by pin X in iuX and by pin Y in iuY. A second unit with the same X
            ' or Y is not added, but iuCnt still counts it, which is how overlapping units are
            ' caught below. Units whose Master(False) is Nothing or has IsTotalHeadExchangeUnit
            ' set are skipped entirely.
            If TypeOf shp.Tag Is IndoorUnit Then
                Dim iu As IndoorUnit = CType(shp.Tag, IndoorUnit)
                If Not iu.Master(False) Is Nothing AndAlso Not iu.Master(False).IsTotalHeadExchangeUnit Then '総熱交換器はチェックしない処理を追加(切り離し用の決定した仮の仕様）
                    If Not iuX.ContainsKey(shp.Pin.X) Then
                        iuX.Add(shp.Pin.X, iu)
                    End If
                    If Not iuY.ContainsKey(shp.Pin.Y) Then
                        iuY.Add(shp.Pin.Y, iu)
                    End If
                    iuCnt = iuCnt + 1
                End If
            ElseIf TypeOf shp.Tag Is FlowSelector Then
                ' When several flow selectors are selected, the last one met in the selection is
                ' the one wired.
                fs = CType(shp.Tag, FlowSelector)
                fsCnt = fsCnt + 1
            End If
        Next

        If fs Is Nothing Then Return ret
        'フローセレクタ台数が集合配管の口数に満たなければ処理を行わない
        If fs IsNot Nothing AndAlso iuCnt > fs.Shape.FunctionPoints.Count - 2 Then
            MessageBox.Show(ResourceUtility.GetInstance().GetString("D0055M0017"), Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return ret
        End If
        'フローセレクタ冷媒自動配管なので、選択されたフローセレクタが1つでなくても処理は行う

        If fs.Direction = FlowSelectorDirectionKeys.down OrElse fs.Direction = FlowSelectorDirectionKeys.up Then
            ' For up and down, units are laid out along X. iuX holding fewer entries than iuCnt
            ' means two units share a pin X, so the routine stops before any pipe is removed.
            If iuX.Count <> iuCnt Then '空調機が重なっていたら自動冷媒配管を行わない
                MessageBox.Show(ResourceUtility.GetInstance().GetString("D0055M0018"), Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Return ret
            End If
            ' The units' current pipes are cleared through RemoveExistingTube, in X order, before
            ' the vertical routine runs.
            RemoveExistingTube(iuX.Select(Function(idu As KeyValuePair(Of Double, IndoorUnit)) idu.Value))
            ret = FlowSelectorAutoTubing_Vertical(fs, iuX)
        ElseIf fs.Direction = FlowSelectorDirectionKeys.right OrElse fs.Direction = FlowSelectorDirectionKeys.left Then
            ' Left and right layouts key on pin Y, so a shared Y is the overlap case here.
            If iuY.Count <> iuCnt Then '空調機が重なっていたら自動冷媒配管を行わない
                MessageBox.Show(ResourceUtility.GetInstance().GetString("D0055M0019"), Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Return ret
            End If
            RemoveExistingTube(iuY.Select(Function(idu As KeyValuePair(Of Double, IndoorUnit)) idu.Value))
            ret = FlowSelectorAutoTubing_Horizontal(fs, iuY)
        End If

        'UndoRedo情報作成
        If ret Then
            ' Runs only after success, so a rejected layout adds nothing to the refrigerant-pipe
            ' layer collection.
            _ts.CollectPolygonShapes(_ts.SdoPage.Shapes, ReservedLayerKeys.RefrigerantTubing, Nothing, InputModeTypes.冷媒配管)
        End If
        Return ret
    End Function

    ''' <summary>
    ''' フローセレクタ冷媒自動配(左右)
    ''' </summary>
    ''' <returns>処理結果(T:成功/F:失敗)</returns>
    ''' <remarks></remarks>
    Private Function FlowSelectorAutoTubing_Horizontal(ByVal fs As FlowSelector, ByVal iuY As SortedList(Of Double, IndoorUnit)) As Boolean
        ' Same bounding-box scan as the header routine, turned 90 degrees. The minX and maxX of
        ' the unit pins decide whether the selector lies on the wrong side of the row.
        Dim rowRect As New SdoRectangle(Double.MaxValue, 0, 0, Double.MaxValue)
        Dim maxX As Double = 0
        Dim minX As Double = Double.MaxValue

        For Each iu As IndoorUnit In iuY.Values
            Dim rect As SdoRectangle = GetBlockRect(iu.Shape.Pin)
            If rect.Left < rowRect.Left Then rowRect.Left = rect.Left
            If rect.Top > rowRect.Top Then rowRect.Top = rect.Top
            If rect.Right > rowRect.Right Then rowRect.Right = rect.Right
            If rect.Bottom < rowRect.Bottom Then rowRect.Bottom = rect.Bottom
            If iu.Shape.Pin.X > maxX Then maxX = iu.Shape.Pin.X
            If iu.Shape.Pin.X < minX Then minX = iu.Shape.Pin.X
        Next
        Dim leftCount As Integer = 0
        Dim rightCount As Integer = 0
        ' Here leftCount holds units whose pin Y is below their port's Y, and rightCount holds
        ' units level with it. A left-facing selector takes the Y-sorted units in reverse port
        ' order (Count+1-i); a right-facing one uses ports 2, 3, ... in order.
        For i As Integer = 0 To iuY.Count - 1
            If fs.Direction = FlowSelectorDirectionKeys.left Then
                If fs.Shape.FunctionPoints(iuY.Count + 1 - i).Location.IdenticalY(iuY.Values(i).Shape.Pin.Y) Then
                    rightCount += 1
                ElseIf iuY.Values(i).Shape.Pin.Y < fs.Shape.FunctionPoints(iuY.Count + 1 - i).Location.Y Then
                    leftCount += 1
                End If
            Else
                If fs.Shape.FunctionPoints(i + 2).Location.IdenticalY(iuY.Values(i).Shape.Pin.Y) Then
                    rightCount += 1
                ElseIf iuY.Values(i).Shape.Pin.Y < fs.Shape.FunctionPoints(i + 2).Location.Y Then
                    leftCount += 1
                End If
            End If
        Next

        ' A left-facing selector needs a pin X of at least maxX, and a right-facing one a pin X of
        ' at most minX. Otherwise the branches would cross the units.
        If (fs.Shape.Pin.X < maxX AndAlso fs.Direction = FlowSelectorDirectionKeys.left) Then
            MessageBox.Show(ResourceUtility.GetInstance().GetString("D0055M0020"), Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Warning) '要素の重なりによる配管不能は禁止
            Return False
        End If
        If (fs.Shape.Pin.X > minX AndAlso fs.Direction = FlowSelectorDirectionKeys.right) Then

            MessageBox.Show(ResourceUtility.GetInstance().GetString("D0055M0021"), Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Warning) '要素の重なりによる配管不能は禁止
            Return False
        End If
        ' Lanes here are 10 apart, so fmin is 10*baseCnt - 10. Example: baseCnt 3 gives 20, and
        ' baseCnt 1 gives 0.
        Dim baseCnt As Integer = Math.Max(leftCount, iuY.Count - leftCount - rightCount) '直線上に並んだ空調機の数
        Dim hDist As Double = fs.Shape.Pin.X '横に伸ばす距離(プラスで上に伸び、マイナスで下に伸びる)
        Dim fmin As Double = 10 * baseCnt - 10 '基準位置からの最小距離

        ' hDist is the gap between the selector's near edge and the nearest unit pin pushed out by
        ' _returnOffset10. Example for left with pin X 300, width 40 and maxX 200: 300 - 20 - (200
        ' + _returnOffset10) = 80 - _returnOffset10.
        If fs.Direction = FlowSelectorDirectionKeys.left Then
            hDist = hDist - fs.Shape.Width / 2 - (maxX + _returnOffset10)
        ElseIf fs.Direction = FlowSelectorDirectionKeys.right Then
            hDist = minX - _returnOffset10 - (hDist + fs.Shape.Width / 2)
        End If

        Dim aDist As Double = 0 'ASの場合でのチェック用距離
        ' A 12-branch selector gets 20 extra in the gap check, and the same aDist later shifts
        ' every lane 20 back toward the units. Example: hDist 5 with fmin 20 passes when
        ' BranchCount is 12 (25 ≥ 20) and fails otherwise.
        If fs.Master.BranchCount = 12 Then 'AS12分岐の場合
            aDist = 20

            If hDist + aDist < fmin Then
                MessageBox.Show(ResourceUtility.GetInstance().GetString("D0055M0022"), Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Warning) '間隔が狭すぎた場合は冷媒配管不能
                Return False
            End If
        Else 'ASタイプ以外はASの場合と同時にチェックする
            If hDist < fmin Then
                MessageBox.Show(ResourceUtility.GetInstance().GetString("D0055M0022"), Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Warning) '間隔が狭すぎた場合は冷媒配管不能
                Return False
            End If
        End If

        '既存の冷媒配管を消す
        For Each iu As IndoorUnit In iuY.Values
            ' Drops the first incoming tube of each unit, its size label shape and the label's
            ' comment entry.
            If iu.InItems.Count > 0 AndAlso TypeOf iu.InItems.Item(0) Is Tube Then
                Dim tube As Tube = CType(iu.InItems.Item(0), Tube)
                If (tube.Shape IsNot Nothing) AndAlso _ts.SdoPage.Shapes.Contains(tube.Shape) Then
                    _ts.SdoPage.Shapes.Remove(tube.Shape, True)
                End If
                If tube.SizeText IsNot Nothing Then
                    If (tube.SizeText.Shape IsNot Nothing) AndAlso _ts.SdoPage.Shapes.Contains(tube.SizeText.Shape) Then
                        _ts.SdoPage.Shapes.Remove(tube.SizeText.Shape, True)
                    End If
                    _ts.Comments.Remove(tube.SizeText)
                End If
                _ts.Tubes.Remove(tube)
            End If
        Next
        ' Reached only after all checks pass, so a rejected layout deletes nothing.
        DeleteFlowSelectorDownstreamPipes(fs)
        If (fs.Direction = FlowSelectorDirectionKeys.left) Then
            '左側に接続されている空調機に対して手前から冷媒配管を作成する
            For i As Integer = 0 To iuY.Count - 1
                Dim newTube As Tube = _ts.Tubes.Add()
                Dim polyline As SdoPolylineShape = _ts.SdoPage.Shapes.AddRightAnglePolylineShape(1)
                polyline.Tag = newTube
                newTube.Shape = polyline
                _ts.InitializeSpgSdoPolylineShape(polyline, InputModeTypes.冷媒配管, 0)

                'SdoPoint="90,185"
                '空調機に接続する処理
                polyline.Vertexes.Add(iuY.Values(i).Shape.Pin)

                'SdoPoint="90,170"
                '手前に移動する処理
                Dim leftOffset As SdoPoint
                ' Each unit first runs horizontally from its pin to a vertical lane past the row's
                ' Right edge, 10 per lane minus aDist. As in the header routine, units below their
                ' port count lanes down from leftCount-1, and the rest restart at 0.
                If i < leftCount Then
                    leftOffset = New SdoPoint(rowRect.Right + 10 * (leftCount - i - 1) - aDist, iuY.Values(i).Shape.Pin.Y)
                Else
                    leftOffset = New SdoPoint(rowRect.Right + 10 * (i - leftCount) - aDist, iuY.Values(i).Shape.Pin.Y)
                End If
                polyline.Vertexes.Add(leftOffset)

                ' A vertical jog to the port's Y is added only if the unit is not level with its
                ' port. A level unit instead raises leftCount, so the next unit starts at lane 0.
                ' The last vertex then runs horizontally to the port's X.
                If Math.Abs(leftOffset.Y - fs.Shape.FunctionPoints(iuY.Count + 1 - i).Location.Y) > 0.0001 Then
                    leftOffset = New SdoPoint(leftOffset.X, fs.Shape.FunctionPoints(iuY.Count + 1 - i).Location.Y)
                    polyline.Vertexes.Add(leftOffset)
                Else
                    leftCount = leftCount + 1
                End If

                '基準位置(20 * i)に移動する処理 
                polyline.Vertexes.Add(fs.Shape.FunctionPoints(iuY.Count + 1 - i).Location.X, leftOffset.Y)
                polyline.Refresh()
            Next
        ElseIf (fs.Direction = FlowSelectorDirectionKeys.right) Then
            '右側に接続されている空調機に対して手前から冷媒配管を作成する
            For i As Integer = 0 To iuY.Count - 1
                Dim newTube As Tube = _ts.Tubes.Add()
                Dim polyline As SdoPolylineShape = _ts.SdoPage.Shapes.AddRightAnglePolylineShape(1)
                polyline.Tag = newTube
                newTube.Shape = polyline
                _ts.InitializeSpgSdoPolylineShape(polyline, InputModeTypes.冷媒配管, 0)

                '空調機に接続する処理
                polyline.Vertexes.Add(iuY.Values(i).Shape.Pin)

                'SdoPoint="90,170"
                '手前に移動する処理
                Dim rightOffset As SdoPoint
                ' Right-facing mirror: lanes lie past the row's Left edge at 10 per lane plus
                ' aDist, and ports are taken in order from index 2.
                If i < leftCount Then
                    rightOffset = New SdoPoint(rowRect.Left - 10 * (leftCount - i - 1) + aDist, iuY.Values(i).Shape.Pin.Y)
                Else
                    rightOffset = New SdoPoint(rowRect.Left - 10 * (i - leftCount) + aDist, iuY.Values(i).Shape.Pin.Y)
                End If
                polyline.Vertexes.Add(rightOffset)

                '基準位置(20 * i)に移動する処理 
                If Math.Abs(rightOffset.Y - fs.Shape.FunctionPoints(i + 2).Location.Y) > 0.0001 Then
                    rightOffset = New SdoPoint(rightOffset.X, fs.Shape.FunctionPoints(i + 2).Location.Y)
                    polyline.Vertexes.Add(rightOffset)
                Else
                    leftCount = leftCount + 1
                End If
                polyline.Vertexes.Add(fs.Shape.FunctionPoints(i + 2).Location.X, rightOffset.Y)
                polyline.Refresh()
            Next
        End If
        ' All False returns come before the deletions, so once pipes have been changed True is the
        ' only outcome.
        Return True
    End Function
#End Region

End Class
