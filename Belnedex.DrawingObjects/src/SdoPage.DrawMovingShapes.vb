' Draws the live preview while shapes are pasted or moved on a page, snapping the moved group to
' nearby points and recording which line tips would connect to which connection points; it also
' draws connection points of linked pages, the selection rectangle and helper lines. The short
' DrawMovingPasteShapes overloads feed the page's stored action state into the full overload. That
' overload builds search points from each moved shape's features, shifted by the raw mouse offset,
' and runs SearchPoint on each one. It picks one winning snap, folds its correction into the
' offset, re-snaps, draws through shapes.DrawMoving, fills the connection dictionary and writes
' the corrected location back to the caller. DrawOutPageLinkConnectPoint temporarily shifts the
' shared device view origin and restores it before the next draw.
Option Explicit On
Option Strict On
Option Compare Binary

Imports System.Collections.Generic
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports Belnedex.Xml

Partial Public NotInheritable Class SdoPage

#Region "プロパティ"
#End Region

#Region "プロパティ"
#End Region

#Region "アクション選択図形データセット"
#End Region

#Region "メソッド"
  ''' <summary>
  ''' 付属の図面コレクション内に定義されている連結点へのリンク連結点を描画します。
  ''' </summary>
  ''' <param name="linkPages">リンク図面情報オブジェクトを設定します。</param>
  ''' <param name="d">描画処理情報</param>
  ''' <param name="shapeOnly">図形単体の描画処理かを設定します。デフォルトはFalseです。</param>
  Private Sub DrawOutPageLinkConnectPoint(ByVal linkPages As ICollection(Of SdoPage), ByVal d As SdoShapeDrawArgs, ByVal shapeOnly As Boolean)

    Dim device As SdoDevice

    device = d.Device

    ' This page's starting point is the reference; a linked page whose own starting point differs
    ' is drawn with the view shifted by the difference between the two.
    Dim isStartingPoint As Boolean = _shapes.IsStartingPoint
    Dim sp As SdoPoint = _shapes.StartingPoint

    ' The original view origin is saved so that it can be restored after each shifted draw; every
    ' linked page is corrected from this origin, not from the previous page's shift.
    Dim wleft As Double = device.ViewWorldLeft
    Dim wtop As Double = device.ViewWorldTop
    For Each linkPage In linkPages

      ' The page itself is skipped, and so is any linked page with no function-point shapes.
      If Not (linkPage Is Me) AndAlso linkPage.Shapes.FunctionPointShapeKeys.Count <> 0 Then

        '描画補正付き描画処理
        Dim linkShapes As SdoShapeCollection = linkPage.Shapes
        Dim isCorrect As Boolean = False
        Dim correctOffsetX As Double = 0.0
        Dim correctOffsetY As Double = 0.0
        ' A correction is applied only when both pages define a starting point and the points
        ' differ; e.g. this page (10,20) and linked page (15,18) give an offset of (5,-2), so
        ' ViewWorldLeft grows by 5 and ViewWorldTop shrinks by 2.
        If isStartingPoint AndAlso linkShapes.IsStartingPoint Then
          Dim csp As SdoPoint = linkShapes.StartingPoint
          If Not csp.Identical(sp) Then
            correctOffsetX = csp.X - sp.X
            correctOffsetY = csp.Y - sp.Y
            isCorrect = True
          End If
        End If
        If isCorrect Then
          device.ViewWorldLeft = wleft + correctOffsetX
          device.ViewWorldTop = wtop + correctOffsetY
        End If

        ' The False pass is drawn under the shifted view, so the linked page's points line up with
        ' this page's starting point.
        linkShapes.DrawPageLinkConnectPoints(d, shapeOnly, False)

        ' The view is restored before the True pass, so that pass and every later page start from
        ' the unshifted origin.
        If isCorrect Then
          device.ViewWorldLeft = wleft
          device.ViewWorldTop = wtop
        End If

        linkShapes.DrawPageLinkConnectPoints(d, shapeOnly, True)
      End If
    Next

  End Sub

  ''' <summary>
  ''' [必須]現在開始している描画アクションで、現時点以降での動的指定された貼り付け用図形リストを描画します。
  ''' </summary>
  ''' <returns>描画に成功したかを返します[True:描画に成功／False:描画に失敗]</returns>
  Public Function DrawMovingPasteShapes() As Boolean
    ' Uses the stored draw args, active action shapes and paste pin as the mouse-down reference;
    ' the stored move location is passed ByRef, so it is overwritten with the snapped position.
    Return DrawMovingPasteShapes(_mouseActionDrawArgs, _activeActionShapes, _pasteShapesPin, _actionMouseMoveLocation, _actionMouseMoveLineTipConnectionInfoDic)
  End Function
  ''' <summary>
  ''' [必須]現在開始している描画アクションで、現時点以降での動的指定された貼り付け用図形リストを描画します。
  ''' </summary>
  ''' <param name="d">マウス状態を設定します。</param>
  ''' <returns>描画に成功したかを返します[True:描画に成功／False:描画に失敗]</returns>
  Public Function DrawMovingPasteShapes(ByVal d As SdoMouseActionDrawArgs) As Boolean
    ' Same as the parameterless form, but draws with the caller's draw args.
    Return DrawMovingPasteShapes(d, _activeActionShapes, _pasteShapesPin, _actionMouseMoveLocation, _actionMouseMoveLineTipConnectionInfoDic)
  End Function
  ''' <summary>
  ''' [必須]現在開始している描画アクションで、現時点以降での動的指定された貼り付け用図形リストを描画します。
  ''' </summary>
  ''' <param name="shapes">貼り付け用の図形コレクションを設定します。</param>
  ''' <param name="mouseDownLocation">貼り付け開始時の基準座標を設定します。</param>
  ''' <param name="mouseMoveLocation">現在の基準座標を設定します。</param>
  ''' <param name="lineTipConnectionInfoDic">線分類先端点の接続状態記録情報を設定します。</param>
  ''' <returns>描画に成功したかを返します[True:描画に成功／False:描画に失敗]</returns>
  Public Function DrawMovingPasteShapes(ByVal d As SdoMouseActionDrawArgs, ByVal shapes As SdoShapeCollection, ByVal mouseDownLocation As SdoPoint, ByRef mouseMoveLocation As SdoPoint, ByVal lineTipConnectionInfoDic As Dictionary(Of SdoShape, SdoLineTipConnectionInfo())) As Boolean

    '戻り情報
    Dim ret As Boolean = False

    '相対的な移動量の算出
    Dim ox As Double = mouseMoveLocation.X - mouseDownLocation.X
    ' Raw offset of the whole group; e.g. mouse down at (100,50) and moved to (130,45) gives
    ' (30,-5).
    Dim oy As Double = mouseMoveLocation.Y - mouseDownLocation.Y

    'ライン先端の接続情報の取得準備
    lineTipConnectionInfoDic.Clear()

    '図形の描画処理あり
    If shapes IsNot Nothing AndAlso shapes.Count <> 0 Then

      ' Set only when at least one search point snaps; it gates the correction step, the
      ' connection output and the snap marks.
      Dim lineTipConnectionFlag As Boolean = False
      ' Maps each line-type shape to the inclusive first and last index of its entries in
      ' searchPoints.
      Dim lineTypeShapeInfoDic As New Dictionary(Of SdoShape, Integer())
      Dim searchPoints As New List(Of SdoSearchPointDatas)
      ' Kept parallel to searchPoints: entry i is the result for search point i, or Nothing when
      ' that search found nothing.
      Dim searchFoundPoints As New List(Of SdoSearchFoundPointDatas)
      ' With point search disabled the lists stay empty and the flag stays False, so the shapes
      ' are drawn at the raw offset.
      If Me.ActionSearchPointEnabled Then

        '検索タイプリストの作成
        Dim spdNormal As New SdoSearchPointDatas
        ' Template for shape feature points such as centers, midpoints, corners and vertices;
        ' right-angle near-connect search is off.
        With spdNormal
          .SearchPrevPoint = New SdoPoint
          .SearchPrevPointFlag = False
          .SearchPoint = New SdoPoint
          .RightAngleActionMode = False
          .NormalPointSearch = True
          .GridLineSearch = True
          .FunctionPointSearch = True
          .RightAngleNearConnectPointSearch = False
          .FunctionPointType = SdoFunctionPointTypes.ConnectPoint
          .AllowSnaps = If(Root IsNot Nothing, Root.AllowSnaps, Nothing)
        End With
        ' Template for line tips and connection points; unlike spdNormal it also searches
        ' connection points reachable at a right angle.
        Dim spdRightAngleNearConnect As New SdoSearchPointDatas
        With spdRightAngleNearConnect
          .SearchPrevPoint = New SdoPoint
          .SearchPrevPointFlag = False
          .SearchPoint = New SdoPoint
          .RightAngleActionMode = False
          .NormalPointSearch = True
          .GridLineSearch = True
          .FunctionPointSearch = True
          .RightAngleNearConnectPointSearch = True
          .FunctionPointType = SdoFunctionPointTypes.ConnectPoint
          .AllowSnaps = If(Root IsNot Nothing, Root.AllowSnaps, Nothing)
        End With

        ' Each template's SearchPoint is overwritten for every point, and a new
        ' SdoSearchPointDatas is built from it before the next point is set.
        For Each shape In shapes

          '親図形キーが有効（垂直掃き出し等で移動、リサイズする必要がない設定になっている）な図形候補点は外す
          Dim sind As Integer = searchPoints.Count
          ' A shape with a parent key skips its type-specific points when it is not ParentAsync or
          ' when its parent is in the moved set too; it still reaches the connection-point step
          ' below the label.
          If shape.ParentShapeKey <> -1 AndAlso ( _
              Not shape.ParentAsync OrElse shapes.Contains(shape.ParentShapeKey)) Then
            GoTo SkipAddFunctionPoints
          End If

          ' Every point is shifted by (ox,oy), so the search runs where the point will sit after
          ' the move.
          Select Case shape.ShapeType
            ' A line offers both tips with function-point search, so they can attach to connection
            ' points; its midpoint is searched without it.
            Case SdoShapeTypes.線分
              If shape.WorkDatas.Count < 2 Then
                GoTo SkipAddFunctionPoints
              End If
              If (shape.NonSnapFlags And SdoShapeNonSnapFlags.端点) = 0 Then
                spdRightAngleNearConnect.SearchPoint = shape.WorkDatas.Item(0)
                spdRightAngleNearConnect.SearchPoint.Offset(ox, oy)
                Dim spd As New SdoSearchPointDatas(spdRightAngleNearConnect)
                spd.FunctionPointSearch = True
                searchPoints.Add(spd)
              End If
              If (shape.NonSnapFlags And SdoShapeNonSnapFlags.中点) = 0 Then
                spdRightAngleNearConnect.SearchPoint = SdoTools.GetMiddlePoint(shape.WorkDatas.Item(0), shape.WorkDatas.Item(1))
                spdRightAngleNearConnect.SearchPoint.Offset(ox, oy)
                Dim spd As New SdoSearchPointDatas(spdRightAngleNearConnect)
                spd.FunctionPointSearch = False
                searchPoints.Add(spd)
              End If
              If (shape.NonSnapFlags And SdoShapeNonSnapFlags.端点) = 0 Then
                spdRightAngleNearConnect.SearchPoint = shape.WorkDatas.Item(shape.WorkDatas.Count - 1)
                spdRightAngleNearConnect.SearchPoint.Offset(ox, oy)
                Dim spd As New SdoSearchPointDatas(spdRightAngleNearConnect)
                spd.FunctionPointSearch = True
                searchPoints.Add(spd)
              End If
            ' The tips get function-point search and interior vertices do not; e.g. 4 work points
            ' give tips 0 and 3 and vertices 1 and 2.
            Case SdoShapeTypes.ポリライン, SdoShapeTypes.直角ポリライン
              If shape.WorkDatas.Count < 2 Then
                GoTo SkipAddFunctionPoints
              End If
              If (shape.NonSnapFlags And SdoShapeNonSnapFlags.端点) = 0 Then
                spdRightAngleNearConnect.SearchPoint = shape.WorkDatas.Item(0)
                spdRightAngleNearConnect.SearchPoint.Offset(ox, oy)
                Dim spd As New SdoSearchPointDatas(spdRightAngleNearConnect)
                spd.FunctionPointSearch = True
                searchPoints.Add(spd)
              End If
              If (shape.NonSnapFlags And SdoShapeNonSnapFlags.交点) = 0 Then
                For i As Integer = 1 To shape.WorkDatas.Count - 2
                  spdRightAngleNearConnect.SearchPoint = shape.WorkDatas.Item(i)
                  spdRightAngleNearConnect.SearchPoint.Offset(ox, oy)
                  Dim spd As New SdoSearchPointDatas(spdRightAngleNearConnect)
                  spd.FunctionPointSearch = False
                  searchPoints.Add(spd)
                Next
              End If
              If (shape.NonSnapFlags And SdoShapeNonSnapFlags.端点) = 0 Then
                spdRightAngleNearConnect.SearchPoint = shape.WorkDatas.Item(shape.WorkDatas.Count - 1)
                spdRightAngleNearConnect.SearchPoint.Offset(ox, oy)
                Dim spd As New SdoSearchPointDatas(spdRightAngleNearConnect)
                spd.FunctionPointSearch = True
                searchPoints.Add(spd)
              End If
            Case SdoShapeTypes.スプライン
              If (shape.NonSnapFlags And SdoShapeNonSnapFlags.端点) = 0 Then
                ' The step equals Count-1, so only the first and last work points are visited;
                ' e.g. 5 points give indices 0 and 4.
                For i As Integer = 0 To shape.WorkDatas.Count - 1 Step shape.WorkDatas.Count - 1
                  spdRightAngleNearConnect.SearchPoint = shape.WorkDatas.Item(i)
                  spdRightAngleNearConnect.SearchPoint.Offset(ox, oy)
                  Dim spd As New SdoSearchPointDatas(spdRightAngleNearConnect)
                  spd.FunctionPointSearch = True
                  searchPoints.Add(spd)
                Next
              End If
            ' The center handle is controlled by the center-point flag; every other handle is
            ' controlled by the midpoint flag.
            Case SdoShapeTypes.円弧
              If shape.EditHandles Is Nothing Then
                GoTo SkipAddFunctionPoints
              End If
              For i As Integer = 0 To shape.EditHandles.Count - 1
                If shape.EditHandles(i).HandleType = SdoShapeEditHandleTypes.中心点 Then
                  If (shape.NonSnapFlags And SdoShapeNonSnapFlags.中心点) = 0 Then
                    spdNormal.SearchPoint = shape.EditHandles(i).Point
                    spdNormal.SearchPoint.Offset(ox, oy)
                    Dim spd As New SdoSearchPointDatas(spdNormal)
                    spd.FunctionPointSearch = False
                    searchPoints.Add(spd)
                  End If
                Else
                  If (shape.NonSnapFlags And SdoShapeNonSnapFlags.中点) = 0 Then
                    spdNormal.SearchPoint = shape.EditHandles(i).Point
                    spdNormal.SearchPoint.Offset(ox, oy)
                    Dim spd As New SdoSearchPointDatas(spdNormal)
                    spd.FunctionPointSearch = False
                    searchPoints.Add(spd)
                  End If
                End If
              Next
            Case SdoShapeTypes.円
              If (shape.NonSnapFlags And SdoShapeNonSnapFlags.中心点) = 0 Then
                spdNormal.SearchPoint = shape.Center
                spdNormal.SearchPoint.Offset(ox, oy)
                Dim spd As New SdoSearchPointDatas(spdNormal)
                spd.FunctionPointSearch = False
                searchPoints.Add(spd)
              End If
              If (shape.NonSnapFlags And SdoShapeNonSnapFlags.中点) = 0 Then
                ' Takes every (Count\8)-th work point; e.g. 32 points give a step of 4 and indices
                ' 0, 4, …, 28, so eight points.
                For i As Integer = 0 To shape.WorkDatas.Count - 1 Step shape.WorkDatas.Count \ 8
                  spdNormal.SearchPoint = shape.WorkDatas.Item(i)
                  spdNormal.SearchPoint.Offset(ox, oy)
                  Dim spd As New SdoSearchPointDatas(spdNormal)
                  spd.FunctionPointSearch = False
                  searchPoints.Add(spd)
                Next
              End If
            Case SdoShapeTypes.楕円
              If (shape.NonSnapFlags And SdoShapeNonSnapFlags.中心点) = 0 Then
                ' The ellipse center is its pin moved by the CenterMiddle pin offset.
                spdNormal.SearchPoint = shape.Pin
                spdNormal.SearchPoint.Offset(shape.GetPinOffset(SdoShapePinTypes.CenterMiddle))
                spdNormal.SearchPoint.Offset(ox, oy)
                Dim spd As New SdoSearchPointDatas(spdNormal)
                spd.FunctionPointSearch = False
                searchPoints.Add(spd)
              End If
              If (shape.NonSnapFlags And SdoShapeNonSnapFlags.中点) = 0 Then
                For i As Integer = 0 To shape.WorkDatas.Count - 1 Step shape.WorkDatas.Count \ 8
                  spdNormal.SearchPoint = shape.WorkDatas.Item(i)
                  spdNormal.SearchPoint.Offset(ox, oy)
                  Dim spd As New SdoSearchPointDatas(spdNormal)
                  spd.FunctionPointSearch = False
                  searchPoints.Add(spd)
                Next
              End If
            Case SdoShapeTypes.領域
              If (shape.NonSnapFlags And SdoShapeNonSnapFlags.交点) = 0 Then
                For i As Integer = 0 To shape.WorkDatas.Count - 1
                  spdNormal.SearchPoint = shape.WorkDatas.Item(i)
                  spdNormal.SearchPoint.Offset(ox, oy)
                  Dim spd As New SdoSearchPointDatas(spdNormal)
                  spd.FunctionPointSearch = False
                  searchPoints.Add(spd)
                Next
              End If
            Case SdoShapeTypes.長方形, SdoShapeTypes.テキスト, SdoShapeTypes.イメージ, SdoShapeTypes.グループ
              ' Walks the bounding box counterclockwise from the left-bottom corner through the
              ' side middles, with the center last.
              For i As Integer = 0 To 8
                Dim t As SdoShapePinTypes = SdoShapePinTypes.LeftBottom
                Select Case i
                  Case 0
                    t = SdoShapePinTypes.LeftBottom
                  Case 1
                    t = SdoShapePinTypes.CenterBottom
                  Case 2
                    t = SdoShapePinTypes.RightBottom
                  Case 3
                    t = SdoShapePinTypes.RightMiddle
                  Case 4
                    t = SdoShapePinTypes.RightTop
                  Case 5
                    t = SdoShapePinTypes.CenterTop
                  Case 6
                    t = SdoShapePinTypes.LeftTop
                  Case 7
                    t = SdoShapePinTypes.LeftMiddle
                  Case 8
                    t = SdoShapePinTypes.CenterMiddle
                End Select
                ' The center uses the center-point flag, the four side middles the midpoint flag,
                ' and the four corners the endpoint flag.
                Select Case t
                  Case SdoShapePinTypes.CenterMiddle  '中心点の描画
                    If (shape.NonSnapFlags And SdoShapeNonSnapFlags.中心点) = 0 Then
                      spdNormal.SearchPoint = shape.Pin
                      spdNormal.SearchPoint.Offset(shape.GetPinOffset(t))
                      spdNormal.SearchPoint.Offset(ox, oy)
                      Dim spd As New SdoSearchPointDatas(spdNormal)
                      spd.FunctionPointSearch = False
                      searchPoints.Add(spd)
                    End If
                  Case SdoShapePinTypes.LeftMiddle, SdoShapePinTypes.CenterTop, SdoShapePinTypes.CenterBottom, SdoShapePinTypes.RightMiddle  '中点の描画
                    If (shape.NonSnapFlags And SdoShapeNonSnapFlags.中点) = 0 Then
                      spdNormal.SearchPoint = shape.Pin
                      spdNormal.SearchPoint.Offset(shape.GetPinOffset(t))
                      spdNormal.SearchPoint.Offset(ox, oy)
                      Dim spd As New SdoSearchPointDatas(spdNormal)
                      spd.FunctionPointSearch = False
                      searchPoints.Add(spd)
                    End If
                  Case Else    '端点の描画
                    If (shape.NonSnapFlags And SdoShapeNonSnapFlags.端点) = 0 Then
                      spdNormal.SearchPoint = shape.Pin
                      spdNormal.SearchPoint.Offset(shape.GetPinOffset(t))
                      spdNormal.SearchPoint.Offset(ox, oy)
                      Dim spd As New SdoSearchPointDatas(spdNormal)
                      spd.FunctionPointSearch = False
                      searchPoints.Add(spd)
                    End If
                End Select
              Next
              Select Case shape.ShapeType
                Case SdoShapeTypes.テキスト
                  Dim tShape As SdoTextShape = CType(shape, SdoTextShape)
                  ' A text shape also offers the first point of its drawer line, only when that
                  ' line is drawn, not locked, has points, and endpoint snapping is allowed.
                  If Not tShape.TextDrawerLineBasePointMoveLock AndAlso _
                      tShape.TextDrawerLineDraw AndAlso 0 < tShape.TextDrawerLinePoints.Count AndAlso _
                      (shape.NonSnapFlags And SdoShapeNonSnapFlags.端点) = 0 Then

                    spdNormal.SearchPoint = tShape.TextDrawerLinePoints.Item(0)
                    spdNormal.SearchPoint.Offset(ox, oy)
                    Dim spd As New SdoSearchPointDatas(spdNormal)
                    spd.FunctionPointSearch = False
                    searchPoints.Add(spd)
                  End If
              End Select
            Case SdoShapeTypes.点, SdoShapeTypes.図面間表示位置同期点
              If (shape.NonSnapFlags And SdoShapeNonSnapFlags.中心点) = 0 Then
                spdNormal.SearchPoint = shape.Center
                spdNormal.SearchPoint.Offset(ox, oy)
                Dim spd As New SdoSearchPointDatas(spdNormal)
                spd.FunctionPointSearch = False
                searchPoints.Add(spd)
              End If
          End Select

' Every shape reaches this point, including those that jumped past their type-specific points.
SkipAddFunctionPoints:

          ' The moved shape's own connection points can snap to other shapes, so they are searched
          ' with function-point search on.
          If (shape.NonSnapFlags And SdoShapeNonSnapFlags.接続点) = 0 Then
            For i As Integer = 0 To shape.FunctionPoints.Count - 1
              Dim f As SdoFunctionPoint = shape.FunctionPoints.Item(i)
              If f.Type = SdoFunctionPointTypes.ConnectPoint Then
                spdRightAngleNearConnect.SearchPoint = f.Location
                spdRightAngleNearConnect.SearchPoint.Offset(ox, oy)
                Dim spd As New SdoSearchPointDatas(spdRightAngleNearConnect)
                spd.FunctionPointSearch = True
                searchPoints.Add(spd)
              End If
            Next
          End If

          ' The range is recorded even when the shape added nothing; its end is then sind-1, and
          ' the later loop over it runs zero times.
          If SdoLineTipConnectionInfo.IsLineTypeShape(shape) Then
            Dim ary(1) As Integer
            ary(0) = sind
            ary(1) = searchPoints.Count - 1
            lineTypeShapeInfoDic.Add(shape, ary)
          End If

        Next

        ' A Nothing placeholder keeps indices aligned, so later loops can read searchPoints(i) and
        ' searchFoundPoints(i) together.
        For Each spd In searchPoints
          Dim sfpd As New SdoSearchFoundPointDatas()
          If SearchPoint(spd, sfpd, True) Then
            searchFoundPoints.Add(sfpd)
            lineTipConnectionFlag = True
          Else
            searchFoundPoints.Add(Nothing)
          End If
        Next

      End If

      Dim fdiff As SdoPoint
      ' One winner is picked among hits with a non-zero SnapType. A lower SnapType value wins. On
      ' a tie, more right-angle near-connect points win; when the current best has none, a
      ' strictly nearer hit wins. E.g. two equal-type hits at distances 3.0 and 1.5, both without
      ' near-connect points, leave the 1.5 hit as the winner.
      If lineTipConnectionFlag Then

        '一致座標系では、一番近い座標点への一致を優先する方針だが
        '座標系スナップは接続関係に大きく影響するため、一番近い座標点に設定することが出来ず
        '(結果地する座標点が変わるとこれまでの一致計算が無意味になる)
        '今回は更に優先して、角度も加味した上で一番近い座標点を優先しようと思う

        Dim mins As Double = Double.MaxValue
        ' -1 means no winner yet; it stays -1 when every hit has SnapType 0, and fdiff then stays
        ' a new SdoPoint.
        Dim mini As Integer = -1
        Dim minsnapt As SdoSnapTypes = SdoSnapTypes.MaxValue
        Dim ncps As Integer = 0
        For i As Integer = 0 To searchPoints.Count - 1
          If searchFoundPoints(i) IsNot Nothing AndAlso searchFoundPoints(i).SnapType <> 0 Then

            Dim mod0 As Boolean = False
            Dim s As Double = SdoTools.GetPointDistance(searchPoints(i).SearchPoint, searchFoundPoints(i).FoundPoint)

            If mini < 0 Then
              mod0 = True
            ElseIf searchFoundPoints(i).SnapType < minsnapt Then
              mod0 = True
            ElseIf searchFoundPoints(i).SnapType = minsnapt Then

              If searchFoundPoints(i).RightAngleNearConnectPoints IsNot Nothing AndAlso ncps < searchFoundPoints(i).RightAngleNearConnectPoints.Count Then
                mod0 = True
              ElseIf ncps = 0 AndAlso Not SdoPoint.IdenticalPointValue(s, mins) AndAlso s < mins Then
                mod0 = True
              End If

            End If

            If mod0 Then
              mini = i
              mins = s
              minsnapt = searchFoundPoints(i).SnapType

              'ポイント取得バッファ情報の更新
              If searchFoundPoints(i).RightAngleNearConnectPoints IsNot Nothing Then
                ncps = searchFoundPoints(i).RightAngleNearConnectPoints.Count
              Else
                ncps = 0
              End If
            End If

          End If
        Next

        '差分情報の更新
        fdiff = New SdoPoint
        ' The winner's correction is found point minus search point; e.g. search (130,45) snapped
        ' to (132,45) gives fdiff (2,0).
        If 0 <= mini Then
          fdiff.X = searchFoundPoints(mini).FoundPoint.X - searchPoints(mini).SearchPoint.X
          fdiff.Y = searchFoundPoints(mini).FoundPoint.Y - searchPoints(mini).SearchPoint.Y

          ' In right-angle mode only the correction along the movement axis is kept: any
          ' horizontal mouse movement drops the Y correction, otherwise the X correction is
          ' dropped.
          If _root.RightAngleActionMode Then
            If mouseMoveLocation.X <> mouseDownLocation.X Then
              fdiff.Y = 0
            Else
              fdiff.X = 0
            End If
          End If

          ' The whole group moves by the raw offset plus the one winning correction, so every
          ' shape keeps its relative position; with the numbers above, ox becomes 32.
          ox = mouseMoveLocation.X - mouseDownLocation.X + fdiff.X
          oy = mouseMoveLocation.Y - mouseDownLocation.Y + fdiff.Y
        End If

      End If

      ' When the total offset is zero within tolerance, there is no re-snap, and drawing happens
      ' only for shapes from another page.
      If Not SdoPoint.IdenticalPointValue(ox, 0) OrElse _
          Not SdoPoint.IdenticalPointValue(oy, 0) Then

        '補正オフセットの反映
        If lineTipConnectionFlag Then

          ' fdiff is assigned only when lineTipConnectionFlag is True, and it is read only under
          ' that same flag.
          For i As Integer = 0 To searchPoints.Count - 1

            '一致関係の補正オフセット反映
            searchPoints(i).SearchPoint.Offset(fdiff)

            '検索開始・終了座標点の再スナップ
            Dim sfpd As New SdoSearchFoundPointDatas()
            ' After the shift, each point is searched again. A hit exactly at the point is kept as
            ' returned. When the search fails, the freshly built result is stored as is.
            If SearchPoint(searchPoints(i), sfpd, True) Then
              If Not sfpd.FoundPoint.Identical(searchPoints(i).SearchPoint) Then

                ' An off-point hit survives only as a right-angle near-connect snap that lies on
                ' the point's vertical or horizontal line; otherwise the result becomes Nothing.
                If sfpd.SnapType = SdoSnapTypes.水平垂直先の接続点 Then
                  ' On a shared X, near-connect points off that X are removed, and the found point
                  ' takes the search point's Y, so it coincides with the search point; the branch
                  ' below does the same for a shared Y.
                  If sfpd.FoundPoint.IdenticalX(searchPoints(i).SearchPoint.X) Then
                    For j As Integer = sfpd.RightAngleNearConnectPoints.Count - 1 To 0 Step -1
                      If Not sfpd.RightAngleNearConnectPoints.Item(j).IdenticalX(searchPoints(i).SearchPoint.X) Then
                        sfpd.RightAngleNearConnectPoints.RemoveAt(j)
                      End If
                    Next
                    sfpd.FoundPoint.Y = searchPoints(i).SearchPoint.Y
                    sfpd.RightAngleNearConnectPoint = sfpd.FoundPoint
                  ElseIf sfpd.FoundPoint.IdenticalY(searchPoints(i).SearchPoint.Y) Then
                    For j As Integer = sfpd.RightAngleNearConnectPoints.Count - 1 To 0 Step -1
                      If Not sfpd.RightAngleNearConnectPoints.Item(j).IdenticalY(searchPoints(i).SearchPoint.Y) Then
                        sfpd.RightAngleNearConnectPoints.RemoveAt(j)
                      End If
                    Next
                    sfpd.FoundPoint.X = searchPoints(i).SearchPoint.X
                    sfpd.RightAngleNearConnectPoint = sfpd.FoundPoint
                  Else
                    sfpd = Nothing
                  End If
                Else
                  sfpd = Nothing
                End If

              End If
            End If
            searchFoundPoints(i) = sfpd

          Next

        End If

      End If

      '図形の表示処理
      If Not SdoPoint.IdenticalPointValue(ox, 0) OrElse _
          Not SdoPoint.IdenticalPointValue(oy, 0) OrElse _
          shapes.Page IsNot Me Then

        ' Drawing happens when the group actually moves or belongs to another page, so a paste
        ' from elsewhere shows even at zero offset; ret becomes True only on this path.
        shapes.DrawMoving(d, ox, oy)

        If lineTipConnectionFlag Then

          'ライン先端の接続スナップ情報出力
          If IsAutoLineTipConnection Then

            ' For each line-type shape, entries in its index range qualify when they used
            ' function-point search and snapped to a shape's connection point. Each qualifying
            ' entry yields that shape's key and function point index, and shapes with no
            ' qualifying entry get no dictionary entry.
            For Each kvp In lineTypeShapeInfoDic

              Dim sind As Integer = kvp.Value(0)
              Dim eind As Integer = kvp.Value(1)
              Dim slst As List(Of SdoLineTipConnectionInfo) = Nothing
              For i As Integer = sind To eind
                If searchPoints(i).FunctionPointSearch AndAlso _
                    searchFoundPoints(i) IsNot Nothing AndAlso _
                    searchFoundPoints(i).Shape IsNot Nothing AndAlso _
                    searchFoundPoints(i).SnapType = SdoSnapTypes.接続点 Then

                  If slst Is Nothing Then
                    slst = New List(Of SdoLineTipConnectionInfo)()
                  End If
                  slst.Add(New SdoLineTipConnectionInfo(searchFoundPoints(i).Shape.Key, searchFoundPoints(i).FunctionPointIndex))

                End If
              Next
              If slst IsNot Nothing Then
                lineTipConnectionInfoDic.Add(kvp.Key, slst.ToArray)
              End If

            Next

          End If

          ' Other snap marks are drawn first and connection-point marks in the second loop, so
          ' connection marks end up on top.
          For i As Integer = 0 To searchFoundPoints.Count - 1
            If searchFoundPoints(i) IsNot Nothing AndAlso searchFoundPoints(i).SnapType <> SdoSnapTypes.None AndAlso _
              searchFoundPoints(i).SnapType <> SdoSnapTypes.接続点 Then
              DrawSearchPointSnapMark(searchPoints(i), searchFoundPoints(i))
            End If
          Next

          For i As Integer = 0 To searchFoundPoints.Count - 1
            If searchFoundPoints(i) IsNot Nothing AndAlso _
                searchFoundPoints(i).SnapType = SdoSnapTypes.接続点 Then
              DrawSearchPointSnapMark(searchPoints(i), searchFoundPoints(i))
            End If
          Next

        End If

        '戻り情報
        ret = True

      End If

    End If

    '移動実座標を反映する
    mouseMoveLocation.X = mouseDownLocation.X + ox
    mouseMoveLocation.Y = mouseDownLocation.Y + oy

    ' mouseMoveLocation was rewritten just above as mouse-down plus the final offset, even when
    ' nothing was drawn; e.g. down (100,50), raw (130,45) and fdiff (2,0) give (132,45).
    Return ret

  End Function

  ''' <summary>
  ''' 選択矩形を描画します。
  ''' </summary>
  ''' <param name="p1">描画点１</param>
  ''' <param name="p2">描画点２</param>
  Public Sub DrawSelectionRect(ByRef p1 As SdoPoint, ByRef p2 As SdoPoint)

    '選択矩形の描画
    Dim d As SdoMouseActionDrawArgs
    ' Uses the stored action draw args rather than a parameter, so it draws on the device of the
    ' current mouse action.
    d = _mouseActionDrawArgs

    Dim dev As SdoDevice
    dev = d.Device

    Dim dp1 As Point
    ' World points are converted to device pixels before drawing.
    dp1 = dev.GetDevicePoint(p1)

    Dim dp2 As Point
    dp2 = dev.GetDevicePoint(p2)

    Dim g As Graphics = d.Device.Graph
    ' The four lines form an axis-aligned rectangle from two opposite corners, so p1 and p2 may be
    ' given in any corner order.
    g.DrawLine(d.SelectionRectPen, dp1.X, dp2.Y, dp2.X, dp2.Y)
    g.DrawLine(d.SelectionRectPen, dp1.X, dp1.Y, dp1.X, dp2.Y)
    g.DrawLine(d.SelectionRectPen, dp2.X, dp1.Y, dp2.X, dp2.Y)
    g.DrawLine(d.SelectionRectPen, dp1.X, dp1.Y, dp2.X, dp1.Y)

  End Sub

  ''' <summary>
  ''' 指定された座標点を通る水平もしくは垂直ラインを表示します。
  ''' </summary>
  ''' <param name="d">描画処理情報</param>
  ''' <param name="startp">開始座標点へのポインタを設定します。</param>
  ''' <param name="endp">終点座標点へのポインタを設定します。</param>
  Private Sub DrawPoleLine(ByVal d As SdoMouseActionDrawArgs, ByRef startp As SdoPoint, ByRef endp As SdoPoint)

    Dim dev As SdoDevice = d.Device

    ' Draws a ray from the start point, in the direction of the end point, out to the edge of the
    ' view.
    Dim dsp As Point = dev.GetDevicePoint(startp)
    Dim dep As Point = dev.GetDevicePoint(endp)

    'dsp - depが描画延長点
    Dim dpp As Point
    dpp = New Point

    ' Equal device Y gives a horizontal ray, to ViewDeviceWidth when the end is to the right, else
    ' to x=0. Otherwise the ray is vertical, to ViewDeviceHeight when the end is lower on screen,
    ' else to y=0. E.g. start (50,80) and end (50,20) draw to (50,0). When both map to the same
    ' pixel, the ray goes left.
    If dsp.Y = dep.Y Then
      If dsp.X < dep.X Then
        dpp = New Point(dev.ViewDeviceWidth, dsp.Y)
      Else
        dpp = New Point(0, dsp.Y)
      End If
    Else
      If dsp.Y < dep.Y Then
        dpp = New Point(dsp.X, dev.ViewDeviceHeight)
      Else
        dpp = New Point(dsp.X, 0)
      End If
    End If

    dev.Graph.DrawLine(d.PoleLinePen, dsp, dpp)

  End Sub

  ''' <summary>
  ''' 指定された座標点を通る接続点ガイドラインを表示します。
  ''' </summary>
  ''' <param name="d">描画処理情報</param>
  ''' <param name="startp">開始座標点へのポインタを設定します。</param>
  ''' <param name="endps">終点座標点へのポインタを設定します。</param>
  Private Sub DrawConnectPointGuideLine(ByVal d As SdoMouseActionDrawArgs, ByRef startp As SdoPoint, ByVal endps As List(Of SdoPoint))

    ' A Nothing list draws nothing, and so does an empty one.
    If endps Is Nothing Then Exit Sub

    Dim dev As SdoDevice = d.Device

    Dim dsp As Point = dev.GetDevicePoint(startp)

    ' One segment runs from the start to each end point, using the same pen as the pole lines.
    For Each p In endps
      Dim dep As Point = dev.GetDevicePoint(p)
      dev.Graph.DrawLine(d.PoleLinePen, dsp, dep)
    Next

  End Sub

#End Region

End Class
