' Builds wiring polylines and their line marks for three layouts: a short U3/U4 control wire stub
' beside a root indoor unit, routes from the first outdoor unit to each indoor unit on a floor,
' and up to three PAC main tube routes that feed one indoor unit. GetRootingListForIMS and
' GetRootingListForPAC gather the root shapes, and each list goes to its matching createLines
' function. That function returns one point list per route and adds mark positions to the caller's
' lineMarks list. Parallel routes are shifted in fixed steps of 10 drawing units so that they do
' not overlap.
Imports System.Drawing
Imports Belnedex.DrawingObjects
Imports Belnedex.CadDrawing

Partial Public Class AutoWiring

  ''' <summary>
  ''' 集控分歧管系統配管描画
  ''' </summary>
  Private Sub drawCentralControlLinkSystemForLC(floorkey As Integer)
    ' The label is U3U4Str on its own line, followed by the resource text with every "$1"
    ' placeholder turned into a line break.
    Dim text = String.Concat(U3U4Str, Environment.NewLine, Replace(MultiLanguageUtility.ResourceUtility.GetInstance.GetString("D0114F0021"), "$1", vbCrLf))
    Dim lineMarks As List(Of List(Of Point)) = New List(Of List(Of Point))()
    Dim u1 As IndoorUnit = _ts.IndoorUnits.FirstOrDefault()
    If u1 IsNot Nothing Then Math.Abs(u1.Shape.Pin.X + u1.Shape.Pin.Y)
    ' A unit counts as a root candidate only if it is on the requested floor, has a RefPort, and
    ' has at least one linked function point whose wire shape is either absent or has vertices.
    Dim rootUnitList As List(Of IndoorUnit) = _ts.IndoorUnits.Where(Function(unit) unit.FloorKey = floorkey AndAlso unit.RefPort IsNot Nothing AndAlso unit.Shape.FunctionPoints.Any(Function(p) p.IsLinked AndAlso (p.WireShape Is Nothing OrElse p.WireShape.Vertexes.Count > 0))).ToList()
    Dim rootus As SdoShape = GetMaster(rootUnitList)

    ' When no master is found, nothing is drawn and no wiring call is made.
    If rootus IsNot Nothing Then
      Dim points2 As List(Of Point) = New List(Of Point)()
      Dim rootPoint As Point = rootus.Pin.ToPoint()
      Math.Floor(rootPoint.X / 200D)
      Dim firstPoint As Point = rootPoint
      ' The stub starts at the left edge of the root shape, 20 units above its bottom edge. With
      ' Pin (1000,500), Width 200 and Height 100 the first point is (900,530). The integer
      ' division \ keeps the half width whole.
      firstPoint.X = CInt(rootPoint.X - CLng(rootus.Width) \ 2)
      firstPoint.Y = CInt(firstPoint.Y + (rootus.Height / 2 - 20))
      points2.Add(firstPoint)
      ' A diagonal step of 10 left and 10 down comes first, then a straight run of 70 to the left.
      ' In the example the points are (890,540) and then (820,540).
      firstPoint.X -= 10
      firstPoint.Y += 10
      points2.Add(firstPoint)
      Dim point2_3 As Point = firstPoint
      firstPoint.X -= 70
      points2.Add(firstPoint)
      ' The mark sits halfway along the 70 unit horizontal run, so in the example it lands at
      ' (855,540).
      point2_3.X = CInt(point2_3.X + (firstPoint.X - point2_3.X) / 2)
      createLineMark(point2_3, lineMarks, LineMarkType.Horizontal)
      ' The text is placed 40 right of the stub's left end and 45 below it, which is (860,585) in
      ' the example.
      drawWiringText(firstPoint.X + 40, firstPoint.Y + 40 + 5, text, CType(decorationLayer, ReservedLayerKeys), SpgDrawingConfig.ControlWire_U3U4, CType(3, SdoShapePinTypes), False)
      ' The stub polyline goes into lineMarks after the mark, so one drawingWiring call draws both
      ' on the decoration layer.
      lineMarks.Add(points2)
      drawingWiring(CType(decorationLayer, ReservedLayerKeys), lineMarks, SpgDrawingConfig.ControlWire_U3U4, Nothing, InstDiagramViewOption.none, Nothing, False)
    End If
  End Sub

  ''' <summary>
  ''' Master/Follower系統の根本リストを取得します.
  ''' </summary>
  Private Function GetRootingListForIMS(floorKey As Integer) As List(Of SdoShape)
    ' Order matters to createLinesForIMS: index 0 is the route root and every later entry is a
    ' route target.
    Dim obj As New List(Of SdoShape)

    ' Outdoor Unitsのリストを取得
    Dim outUnitList As List(Of OutdoorUnit) = _ts.OutdoorUnits.Where(Function(ou) ou.FloorKey = floorKey).ToList()
    ' An empty list is returned when the floor has no outdoor unit or no indoor unit, so that
    ' createLinesForIMS draws nothing.
    If outUnitList.Count = 0 Then Return obj

    Dim shapeList As List(Of SdoShape) = _ts.IndoorUnits.Where(Function(q) q.FloorKey = floorKey).Select(Function(query) CType(query.Shape, SdoShape)).ToList()
    If shapeList.Count = 0 Then Return obj
    ' Only the first outdoor unit on the floor is used as the root, even when there are several.
    Dim refShape As SdoShape = outUnitList.First.Shape

    obj.Add(refShape)

    ' Indoor shapes are sorted by Key so that route order, and with it each route's lane offset,
    ' stays the same from run to run.
    For Each item As SdoShape In shapeList.OrderBy(Function(i) i.Key)
      obj.Add(item)
    Next

    Return obj
  End Function

  ''' <summary>
  ''' Master/Follower系統の配管を作成する
  ''' </summary>
  Private Function createLinesForIMS(ByVal rootList As List(Of SdoShape), ByRef lineMarks As List(Of List(Of Point))) As List(Of List(Of Point))

    ' Returns one four point route per target. Each route goes down from the root's row, across,
    ' and then down to the target.
    Dim retPointsList As New List(Of List(Of Point))

    ' 根本のリストがない場合は後続処理を行わない.
    If rootList.Where(Function(r) TypeOf r.Tag Is OutdoorUnit).Count = 0 Then
      Return retPointsList
    End If

    ' The number of routes is capped by both the root's function point count and the number of
    ' targets. A root with 2 points and 3 targets gives 2 routes.
    Dim rootCount As Integer = rootList(0).FunctionPoints.Count

    Dim followerCount As Integer = rootList.Count - 1
    Dim loopCount As Integer = Math.Min(rootCount, followerCount)

    Dim startPoint1 As Point = Nothing
    Dim startPoint2 As Point = Nothing
    Dim endPoint1 As Point = Nothing
    Dim endPoint2 As Point = Nothing

    ' Routes end 10 units left of each target's pin.
    Dim lenToOutdoor As Integer = -10   ' 三方管に接続されるフォロワー器の距離

    For index As Integer = 0 To loopCount - 1

      Dim pointList As New List(Of Point)

      ' The root's X is shifted left by half the route count times 10 so that the vertical lanes
      ' are centred on it. The / operator gives a Double here, so with a root at X 500 and 3
      ' routes the result is 500 - 15 = 485, and the lanes fall at 485, 495 and 505.
      Dim intsectX As Integer = rootList(0).Pin.X - (loopCount / 2) * 10
      ' The horizontal run sits 10 below the midpoint between root and target, plus 10 more per
      ' index. With a root at Y 100 and a target at Y 300, index 1 gives 200 + 10 + 10 = 220.
      Dim interSectY As Integer = (rootList(0).Pin.Y + rootList(index + 1).Pin.Y) / 2 + 10
      startPoint1 = New Point(intsectX + (index * 10), rootList(0).Pin.Y)
      startPoint2 = New Point(startPoint1.X, interSectY + (index * 10))
      ' With a target at (800,300) the route continues to (790,220) and then down to (790,300).
      endPoint1 = New Point(CInt(rootList(index + 1).Pin.X + lenToOutdoor), startPoint2.Y)
      endPoint2 = New Point(endPoint1.X, rootList(index + 1).Pin.Y)

      pointList.Add(startPoint1)
      pointList.Add(startPoint2)
      pointList.Add(endPoint1)
      pointList.Add(endPoint2)

      '　ライン記号作成
      Dim lModelPos As New Point(endPoint1.X, (endPoint1.Y + endPoint2.Y) / 2)
      ' The mark goes at the middle of the final vertical drop, (790,260) in the example, using
      ' mark type 3.
      CreateLineMarkForLC(lModelPos, lineMarks, 3)

      retPointsList.Add(pointList)

    Next

    Return retPointsList

  End Function

  ''' <summary>
  ''' 集合管三方管の起点リストを取得します.
  ''' </summary>
  ''' <param name="floorKey"></param>
  ''' <returns></returns>
  Private Function GetRootingListForPAC(floorKey As Integer) As List(Of SdoShape)

    ' Holds the shape of the first unit of each of System1 to System3, in order. Systems with no
    ' units or no shape are left out, so the later entries move forward.
    Dim rootList As New List(Of SdoShape)

    For posIndex As LargePACSysPos = LargePACSysPos.System1 To LargePACSysPos.System3
      If _ts.LargePACUnits(posIndex).Units.Any AndAlso Not _ts.LargePACUnits(posIndex).Units.First.Shape Is Nothing Then
        rootList.Add(_ts.LargePACUnits(posIndex).Units.First.Shape)
      End If
    Next

    Return rootList
  End Function

  ''' <summary>
  ''' 集合管三方管の配管を作成します.
  ''' </summary>
  Private Function createLinesForPAC(ByVal rootList As List(Of SdoShape), ByRef lineMarks As List(Of List(Of Point))) As List(Of List(Of Point))

    ' 全ての集合管の起点が取得できない場合は終了
    Dim retPointsList As New List(Of List(Of Point))
    ' Every system counted in SystemCount must have supplied a root. Otherwise an empty list is
    ' returned and no marks or labels are drawn.
    If rootList.Count <> _ts.LargePACDetail.SystemCount Then
      Return retPointsList
    End If

    Dim indoorU1 As SdoShape = Nothing

    ' 内機ユニット数が1台の場合に単独スタブ配管の作成処理を行う.
    If _ts.IndoorUnits.Count = 1 AndAlso _ts.IndoorUnits.First.Shape IsNot Nothing Then
      ' Routing here needs exactly one indoor unit. Its function points 0, 1 and 2 are the end
      ' points for systems 1, 2 and 3.
      indoorU1 = _ts.IndoorUnits.First.Shape
    Else
      Return retPointsList
    End If

    ' System１の場合
    If Not _ts.PacMainTube_1 Is Nothing AndAlso Not _ts.PacMainTube_1.Shape Is Nothing Then
      Dim rootus As SdoShape = rootList(0)
      Dim pacMainTubes As SdoShape = _ts.PacMainTube_1.Shape
      Dim startPoint As SdoPoint = pacMainTubes.Vertexes.Item(0)
      Dim endPoint As SdoPoint = pacMainTubes.Vertexes.Item(pacMainTubes.Vertexes.Count - 1)
      Dim retPoints As New List(Of Point)

      Dim rvs As Boolean = False
      Dim startIndex As Integer = 0
      Dim endIndex As Integer = 0
      ' The tube is walked from the root pin toward the indoor point, in reverse when it was
      ' stored the other way round. If neither end matches, both indexes stay 0 and only the first
      ' vertex is used.
      If startPoint.Identical(rootus.Pin) AndAlso endPoint.Identical(indoorU1.FunctionPoints(0).Location) Then
        endIndex = pacMainTubes.Vertexes.Count - 1
      ElseIf endPoint.Identical(rootus.Pin) AndAlso startPoint.Identical(indoorU1.FunctionPoints(0).Location) Then
        startIndex = pacMainTubes.Vertexes.Count - 1
        rvs = True
      End If

      ' The For loop needs a negative step to count down from the last vertex to 0.
      Dim addvalue As Integer = If(rvs, -1, 1)
      For index = startIndex To endIndex Step addvalue
        Dim sp As SdoPoint = pacMainTubes.Vertexes.Item(index)
        ' System 1 and System 2 points are shifted 10 right and 10 up from the tube vertices, so
        ' the wire is drawn beside the tube rather than on it.
        sp.X += 10
        sp.Y -= 10
        retPoints.Add(sp.ToPoint)
      Next
      retPointsList.Add(retPoints)

      Dim maxlength As Integer
      Dim markPos As Point
      Dim markType As LineMarkType = LineMarkType.Horizontal
      ' Finds the longest segment and puts the mark at its midpoint, vertical when the Y change is
      ' larger and horizontal otherwise. For (100,100), (100,300), (400,300) the first segment
      ' gives (100,200) as Vertical. The 300 long second segment then replaces it with (250,300)
      ' as Horizontal.
      For i = 0 To retPoints.Count - 2
        Dim p0 As Point = retPoints(i)
        Dim p1 As Point = retPoints(i + 1)
        Dim x_diff As Integer = Math.Abs(p1.X - p0.X)
        Dim y_diff As Integer = Math.Abs(p1.Y - p0.Y)
        ' A tie between the X and Y changes goes to the horizontal branch. Because the comparison
        ' is strict, the first of two equally long segments keeps the mark.
        If (x_diff < y_diff) Then
          If (y_diff > maxlength) Then
            markPos.X = p0.X
            markPos.Y = p0.Y + ((p1.Y - p0.Y) / 2)
            maxlength = y_diff
            markType = LineMarkType.Vertical
          End If
        Else
          If (x_diff > maxlength) Then
            markPos.Y = p0.Y
            markPos.X = p0.X + ((p1.X - p0.X) / 2)
            maxlength = x_diff
            markType = LineMarkType.Horizontal
          End If
        End If
      Next

      ' The U1/U2 label is drawn from the mark position to a point 30 units to its left.
      createLineMark(markPos, lineMarks, markType)

      '## u1u2表記追加 start
      drawWiringU1U2Text(markPos, New Point(markPos.X - 30, markPos.Y))
      '## u1u2表記追加 end

    End If


    ' System2の場合
    If _ts.LargePACDetail.SystemCount > 1 AndAlso Not _ts.PacMainTube_2 Is Nothing AndAlso Not _ts.PacMainTube_2.Shape Is Nothing Then
      Dim rootus2 As SdoShape = rootList(1)
      Dim pacMainTubes As SdoShape = _ts.PacMainTube_2.Shape
      Dim startPoint As SdoPoint = pacMainTubes.Vertexes.Item(0)
      Dim endPoint As SdoPoint = pacMainTubes.Vertexes.Item(pacMainTubes.Vertexes.Count - 1)
      Dim retPoints As New List(Of Point)

      Dim rvs As Boolean = False
      Dim startIndex As Integer = 0
      Dim endIndex As Integer = 0
      ' System 2 is checked against indoor function point 1 and needs SystemCount to be greater
      ' than 1.
      If startPoint.Identical(rootus2.Pin) AndAlso endPoint.Identical(indoorU1.FunctionPoints(1).Location) Then
        endIndex = pacMainTubes.Vertexes.Count - 1
      ElseIf endPoint.Identical(rootus2.Pin) AndAlso startPoint.Identical(indoorU1.FunctionPoints(1).Location) Then
        startIndex = pacMainTubes.Vertexes.Count - 1
        rvs = True
      End If

      Dim addvalue As Integer = If(rvs, -1, 1)
      For index = startIndex To endIndex Step addvalue
        Dim sp As SdoPoint = pacMainTubes.Vertexes.Item(index)
        sp.X += 10
        sp.Y -= 10
        retPoints.Add(sp.ToPoint)
      Next
      retPointsList.Add(retPoints)

      Dim maxlength As Integer
      Dim markPos As Point
      Dim markType As LineMarkType = LineMarkType.Horizontal
      For i = 0 To retPoints.Count - 2
        Dim p0 As Point = retPoints(i)
        Dim p1 As Point = retPoints(i + 1)
        Dim x_diff As Integer = Math.Abs(p1.X - p0.X)
        Dim y_diff As Integer = Math.Abs(p1.Y - p0.Y)
        If (x_diff < y_diff) Then
          If (y_diff > maxlength) Then
            markPos.X = p0.X
            markPos.Y = p0.Y + ((p1.Y - p0.Y) / 2)
            maxlength = y_diff
            markType = LineMarkType.Vertical
          End If
        Else
          If (x_diff > maxlength) Then
            markPos.Y = p0.Y
            markPos.X = p0.X + ((p1.X - p0.X) / 2)
            maxlength = x_diff
            markType = LineMarkType.Horizontal
          End If
        End If
      Next

      createLineMark(markPos, lineMarks, markType)

      '## u1u2表記追加 start
      drawWiringU1U2Text(markPos, New Point(markPos.X - 30, markPos.Y))
      '## u1u2表記追加 end

    End If


    ' System3の場合
    If _ts.LargePACDetail.SystemCount = 3 AndAlso Not _ts.PacMainTube_3 Is Nothing AndAlso Not _ts.PacMainTube_3.Shape Is Nothing Then
      Dim rootus3 As SdoShape = rootList(2)
      Dim pacMainTubes As SdoShape = _ts.PacMainTube_3.Shape
      Dim startPoint As SdoPoint = pacMainTubes.Vertexes.Item(0)
      Dim endPoint As SdoPoint = pacMainTubes.Vertexes.Item(pacMainTubes.Vertexes.Count - 1)
      Dim retPoints As New List(Of Point)

      Dim rvs As Boolean = False
      Dim startIndex As Integer = 0
      Dim endIndex As Integer = 0
      ' System 3 needs SystemCount to be exactly 3 and is matched against indoor function point 2.
      If startPoint.Identical(rootus3.Pin) AndAlso endPoint.Identical(indoorU1.FunctionPoints(2).Location) Then
        endIndex = pacMainTubes.Vertexes.Count - 1
      ElseIf endPoint.Identical(rootus3.Pin) AndAlso startPoint.Identical(indoorU1.FunctionPoints(2).Location) Then
        startIndex = pacMainTubes.Vertexes.Count - 1
        rvs = True
      End If

      Dim addvalue As Integer = If(rvs, -1, 1)
      For index = startIndex To endIndex Step addvalue
        Dim sp As SdoPoint = pacMainTubes.Vertexes.Item(index)
        ' Unlike Systems 1 and 2, System 3 is shifted 10 to the left, which keeps it apart from
        ' the System 2 route.
        sp.X -= 10
        sp.Y -= 10
        retPoints.Add(sp.ToPoint)
      Next
      retPointsList.Add(retPoints)

      Dim maxlength As Integer
      Dim markPos As Point
      Dim markType As LineMarkType = LineMarkType.Horizontal
      For i = 0 To retPoints.Count - 2
        Dim p0 As Point = retPoints(i)
        Dim p1 As Point = retPoints(i + 1)
        Dim x_diff As Integer = Math.Abs(p1.X - p0.X)
        Dim y_diff As Integer = Math.Abs(p1.Y - p0.Y)
        If (x_diff < y_diff) Then
          If (y_diff > maxlength) Then
            markPos.X = p0.X
            markPos.Y = p0.Y + ((p1.Y - p0.Y) / 2)
            maxlength = y_diff
            markType = LineMarkType.Vertical
          End If
        Else
          If (x_diff > maxlength) Then
            markPos.Y = p0.Y
            markPos.X = p0.X + ((p1.X - p0.X) / 2)
            maxlength = x_diff
            markType = LineMarkType.Horizontal
          End If
        End If
      Next

      createLineMark(markPos, lineMarks, markType)

      '## u1u2表記追加 start
      drawWiringU1U2Text(markPos, New Point(markPos.X - 30, markPos.Y))
      '## u1u2表記追加 end

    End If
    ' The defrost line is created whenever both early checks were passed, even if no main tube was
    ' present.
    CreateDefrostLine_PAC(True)

    Return retPointsList
  End Function

End Class
