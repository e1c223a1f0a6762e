' Lays out the central-control controller tree on a CAD export page and adds PMV kit and ball
' valve symbols along refrigerant pipes. SetControllerShape places one controller rectangle at a
' grid cell derived from its depth and sibling order. It wires that rectangle to the point handed
' down by its parent, optionally draws a breaker with caption and power wiring, then calls itself
' for each child. AddAccessories first runs AddPmvkitAndBallValve over the CadNode tree, which
' places symbols and records in a shared dictionary which pipe shape each symbol sits on.
' AddAccessories then cuts each recorded pipe polyline at the symbols' connect points.
Imports Belnedex.DrawingObjects

Partial Public Class CadDataExportPage

#Region "定数"

#End Region

#Region "変数"



#End Region

#Region "集中管理コントローラー"

  ''' <summary>
  ''' 集中管理コントローラーを配置
  ''' </summary>
  ''' <param name="page">ページ</param>
  ''' <param name="tsCentralControl">ツリー全体</param>
  ''' <param name="item">サブツリーのルートノード</param>
  ''' <param name="xOffset">X原点座標</param>
  ''' <param name="yOffset">Y原点座標</param>
  ''' <param name="x">対象アイテムの階層深さ</param>
  ''' <param name="y">対象アイテムの兄弟内順序</param>
  ''' <param name="preShape">直上アイテムのシェイプ</param>
  ''' <param name="prePoint">直上アイテムの配置位置</param>
  Private Function SetControllerShape(page As SdoPage _
                                      , tsCentralControl As CentralControllerImages _
                                      , item As CentralControllerImage _
                                      , xOffset As Double _
                                      , yOffset As Double _
                                      , x As Integer _
                                      , y As Integer _
                                      , preShape As SdoShape _
                                      , prePoint As SdoPoint _
                                      , Optional ByRef controlShapeList As List(Of SdoShape) = Nothing) As SdoShape

    Dim pt As SdoPoint
    Dim lowerPt As SdoPoint
    Dim lineShape As SdoLineShape
    Dim pol As SdoPolylineShape
    Dim vtxList As List(Of SdoPoint)

    ' Grid placement: each depth step moves 120 in negative X and each sibling step 150 in
    ' negative Y, e.g. x=2, y=3 gives (xOffset-240, yOffset-450).
    pt = New SdoPoint(xOffset - 120 * x, yOffset - y * 150)
    ' 外枠を作成する
    Dim rctShape As SdoShape = Me.AddControllerShape(page, pt, item)

    ' Right-edge midpoint of the rectangle; stubs, link points and the RS485 drop are all measured
    ' from here.
    lowerPt = New SdoPoint(rctShape.Pin.X + rctShape.Width / 2, rctShape.Pin.Y)

    ' The optional ByRef list collects every rectangle of the whole tree, because the same list is
    ' passed down each recursive call.
    If Not controlShapeList Is Nothing Then
      controlShapeList.Add(rctShape)
    End If

    Dim preItem As CentralControllerImage = Nothing
    ' Only non-root calls have a preShape; the root gets no incoming line.
    If Not preShape Is Nothing Then
      preItem = TryCast(preShape.Tag, CentralControllerImage)
      ' A 40-unit horizontal stub from the right edge; its end (lowerPt.X + 40) is where the line
      ' from the parent arrives.
      lineShape = page.Shapes.AddLine(lowerPt, New SdoPoint(lowerPt.X + 40, lowerPt.Y), -1)
      InitializeShape(lineShape, UnitLayerName)
      lineShape.Refresh()

      ' 直上アイテムの配置位置から線を引く
      vtxList = New List(Of SdoPoint)
      vtxList.Add(prePoint)
      ' The corner vertex is added only when the parent's link point is not already in line with
      ' the stub end, so no duplicate vertex is produced.
      If lowerPt.X + 40 <> prePoint.X Then
        vtxList.Add(New SdoPoint(lowerPt.X + 40, prePoint.Y))
      End If
      vtxList.Add(New SdoPoint(lowerPt.X + 40, lowerPt.Y))
      pol = page.Shapes.AddPolyline(-1)
      pol.Vertexes.AddRange(vtxList)
      InitializeShape(pol, UnitLayerName)
      pol.Refresh()
    End If


    ' 電源にすでにアダプタがどう接続するとしているコントローラーが存在する場合は
    ' アクセサリーコントローラーと電源アダプターを配置する。
    Dim controllerPowerSupplyTexts() As String = Me.getControllerSupplyText(item.Master)
    ' The list is empty when PowerCaption is blank, so controllers without a caption get no
    ' breaker, text or power wiring.
    If controllerPowerSupplyTexts.Any Then
      ' アクセサリータイプコントローラー構成/マルチ集中管理コントローラー構成
      ' パターンの場合に仮ブレーカーを図示する
      ' それ以外は仮ブレーカーの配置をしない
      Dim IsViewBreaker As Boolean = Not Me.ControllerIsPowerAdapter(item.Master)
      ' Breaker centre sits 60 beyond the rectangle's left edge and offset 60 in Y from its
      ' centre.
      Dim breakerShape As SdoShape = Me.AddBrakerShape(page,
                                                       New SdoPoint(rctShape.Pin.X - rctShape.Width / 2 - 60,
                                                                    rctShape.Pin.Y + 60),
                                                       IsViewBreaker)
      Dim txt As String = controllerPowerSupplyTexts(0)
      ' First caption line is 15 below the breaker pin; a second line, when the caption was split,
      ' goes 30 below.
      Dim sdoTextShape As SdoTextShape = page.Shapes.AddText(breakerShape.Pin.X, breakerShape.Pin.Y - 15, txt, -1)

      InitializeShape(sdoTextShape, PowerSourceLayerName)
      sdoTextShape.PinType = SdoShapePinTypes.CenterMiddle
      sdoTextShape.TextFontName = _textFontName
      sdoTextShape.TextFontHeight = 15
      sdoTextShape.Refresh()
      If controllerPowerSupplyTexts.Count >= 2 Then
        txt = controllerPowerSupplyTexts(1)
        sdoTextShape = page.Shapes.AddText(breakerShape.Pin.X, breakerShape.Pin.Y - 30, txt, -1)
        InitializeShape(sdoTextShape, PowerSourceLayerName)
        sdoTextShape.PinType = SdoShapePinTypes.CenterMiddle
        sdoTextShape.TextFontName = _textFontName
        sdoTextShape.TextFontHeight = 15
        sdoTextShape.Refresh()
      End If

      Dim vtxList2 As New List(Of SdoPoint)
      vtxList2.Clear()
      ' Incoming supply wire: 40 units ending at the breaker's left edge, with no source shape.
      vtxList2.Add(New SdoPoint(breakerShape.Pin.X - breakerShape.Width / 2 - 40, breakerShape.Pin.Y))
      vtxList2.Add(New SdoPoint(breakerShape.Pin.X - breakerShape.Width / 2, breakerShape.Pin.Y))
      Me.AddPowerSupplyWiring(page, vtxList2, WireTypeKeys.二本, Nothing, breakerShape)

      vtxList2.Clear()
      ' Outgoing wire runs from the breaker's right edge to X = rectangle centre + 10, then turns
      ' to the rectangle edge at Pin.Y + Height/2.
      vtxList2.Add(New SdoPoint(breakerShape.Pin.X + breakerShape.Width / 2, breakerShape.Pin.Y))
      vtxList2.Add(New SdoPoint(rctShape.Pin.X + 10, breakerShape.Pin.Y))
      vtxList2.Add(New SdoPoint(rctShape.Pin.X + 10, rctShape.Pin.Y + rctShape.Height / 2))
      Me.AddPowerSupplyWiring(page, vtxList2, WireTypeKeys.二本, breakerShape, rctShape)
    End If


    ' 子供ごとに生成
    ' ※この関数内で再帰的に呼ばれる
    Dim count As Integer = 0
    Dim tempX As Integer = x
    Dim tempY As Integer = y
    Dim linkPoint = New SdoPoint(0, 0)
    For Each key As Integer In item.ChildKeys
      Dim childCr As CentralControllerImage = tsCentralControl.SearchControllerKey(key)

      Dim Vert As Boolean = False '垂直線が出なかったときTrue

      ' For the root, or when preItem has a TccLink parent wire, each child whose own wire is not
      ' TccLink shifts lowerPt down 14. lowerPt is never reset, so the shift adds up across such
      ' children.
      If preItem Is Nothing OrElse (preItem.ParentConnectWireType = GlobalModule.ControlWireTypeKeys.CentralControl_TccLink) Then

          If childCr.ParentConnectWireType <> GlobalModule.ControlWireTypeKeys.CentralControl_TccLink Then
              lowerPt.Y -= 14
              Vert = True
          End If

      End If

      ' The Tag is set to the child about to be placed, so the recursive call reads this child
      ' back as its preItem through preShape.Tag.
      rctShape.Tag = childCr
      ' Later siblings link from the rectangle's left edge, 10 below its centre, and step one
      ' column deeper. tempX is not reset, so the third child lands at x+2.
      If count > 0 Then
        ' 複数子供をもっているときは下に配置する
        tempX += 1
        linkPoint = New SdoPoint(rctShape.Pin.X - rctShape.Width / 2, rctShape.Pin.Y - 10)
      Else
        ' For the first child the link point ends up 14 below the original stub height either way.
        ' When Vert is set, lowerPt has already moved, so the line below is horizontal; otherwise
        ' it drops 14 over its 40-unit run.
        If Vert Then
          linkPoint = New SdoPoint(lowerPt.X + 40, lowerPt.Y)
        Else
          linkPoint = New SdoPoint(lowerPt.X + 40, lowerPt.Y - 14)

        End If

        If item.ChildKeys.Count > 0 Then
          ' 子供を持っているときはコントローラー下部から、線を延ばしコントローラーのリンク用ポイントとする
          lineShape = page.Shapes.AddLine(lowerPt, linkPoint, -1)
          InitializeShape(lineShape, UnitLayerName)
          lineShape.Refresh()
        End If
      End If
      ' Every child gets row y+1 because tempY is restored to y after each call; only the column
      ' differs between siblings.
      tempY += 1
      ' The returned rectangle is discarded here; the child draws its own incoming line from
      ' linkPoint.
      Me.SetControllerShape(page, tsCentralControl, childCr, xOffset, yOffset, tempX, tempY, rctShape, linkPoint, controlShapeList)
      tempY = y
      count += 1
    Next

    ' 接続ない場合
    If count = 0 Then

      ' Leaf controllers whose key is in JoinRs485Setting get a drop line, a wavy break mark and a
      ' label. Exit For stops after the first matching key.
      For Each joinCollID As Integer In tsCentralControl.JoinRs485Setting.Keys
        If item.Key = joinCollID Then

          vtxList = New List(Of SdoPoint)

          ' pt2 ends a 100-unit drop below the stub end, which is itself 14 below lowerPt.
          Dim pt2 As New SdoPoint(lowerPt.X + 40, lowerPt.Y - 14 - 100)

          vtxList.Add(New SdoPoint(lowerPt.X, lowerPt.Y - 14))
          vtxList.Add(New SdoPoint(lowerPt.X + 40, lowerPt.Y - 14))
          vtxList.Add(pt2)

          pol = page.Shapes.AddPolyline(-1)
          pol.Vertexes.AddRange(vtxList)
          InitializeShape(pol, UnitLayerName)
          pol.Refresh()

          AddWavyLineHorizon(page, pt2, UnitLayerName, False)

          Dim instance As MultiLanguageUtility.ResourceUtility = MultiLanguageUtility.ResourceUtility.GetInstance()

          Dim tempText As String = instance.GetString("D0114F0019")

          Dim txtShp As SdoTextShape = page.Shapes.AddText(0, 0, tempText, -1)
          InitializeShape(txtShp, UnitLayerName)
          txtShp.TextHAligin = SdoTextHAlignTypes.中央揃え
          txtShp.PinType = SdoShapePinTypes.LeftMiddle
          txtShp.TextFontName = _textFontName
          txtShp.TextFontHeight = 15

          txtShp.Refresh()
          ' The label is pinned by its left-middle 10 below the wavy mark, after Refresh has sized
          ' it.
          txtShp.Pin = New SdoPoint(pt2.X, pt2.Y - 10)
          ' RS485に接続コントローラーは一つしかないのでここでやめる
          Exit For


        End If
      Next
    End If

    ' When the item has children, the returned rectangle's Tag holds the last child placed.
    Return rctShape

  End Function

  ''' <summary>
  ''' 集中管理コントローラー外枠図形を追加する
  ''' </summary>
  ''' <param name="page">ページ</param>
  ''' <param name="pt">基準座標</param>
  ''' <param name="ctr">集中管理コントローラー</param>
  Private Function AddControllerShape(page As SdoPage, pt As SdoPoint, ctr As CentralControllerImage) As SdoShape

    Const CENTRAL_CONTROLLER_WIDTH As Double = 40.0
    Const CENTRAL_CONTROLLER_HEIGHT As Double = 40.0
    ' The 40×40 rectangle is built at the origin and then moved by pinning its centre to pt.
    Dim rctShape As SdoRectangleShape = page.Shapes.AddRectangle(New SdoPoint(0, 0), New SdoPoint(CENTRAL_CONTROLLER_WIDTH, CENTRAL_CONTROLLER_HEIGHT), -1)
    InitializeShape(rctShape, UnitLayerName)
    rctShape.PinType = SdoShapePinTypes.CenterMiddle
    rctShape.Pin = pt

    ' テキストを追加する
    If ctr.Master IsNot Nothing Then
      Dim sList As New List(Of String)
      ' A non-empty model number is the single label line. Otherwise a name such as "ABC(100V)"
      ' becomes "ABC" and "(100V)". Only the first two split parts are used, so "A(B)(C)" yields
      ' "A" and "(B)".
      If ctr.Master.ModelNumber.Length > 0 Then
        sList.Add(ctr.Master.ModelNumber)
      Else
        If ctr.Master.Name.Contains("(") Then
          Dim aList As List(Of String) = ctr.Master.Name.Split("("c).ToList
          sList.Add(aList(0))
          sList.Add("(" & aList(1))
        Else
          sList.Add(ctr.Master.Name)
        End If
      End If
      Dim n As Integer = 0
      For Each s As String In sList
        Dim txtShape As SdoTextShape = AddText(page, s, UnitLayerName, rctShape.Pin, SdoShapePinTypes.LeftBottom, 1)
        ' Each line shifts left by 15 plus half its own width and drops by the rectangle height
        ' plus 23 per line: 40 for the first line, 63 for the second.
        txtShape.Pin = New SdoPoint(txtShape.Pin.X - 15 - txtShape.Width / 2, txtShape.Pin.Y - rctShape.Height - (n * 23))
        txtShape.Refresh()

        n += 1

      Next

    End If

    Return rctShape

  End Function

  ''' <summary>
  ''' コントローラーに接続している電源のテキスト内容を戻す
  ''' </summary>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Private Function getControllerSupplyText(ByVal master As FixedCentralController) As String()

    ' Accessing PowerCaption throws NullReferenceException when master is Nothing, so callers must
    ' pass a master.
    Dim sPowerCaption As String = master.PowerCaption

    If String.IsNullOrWhiteSpace(sPowerCaption) Then
      getControllerSupplyText = {}
      Exit Function
    End If

    Dim ary() As String
    ' The caption is split on single spaces, so consecutive spaces yield empty parts that still
    ' count toward the length test.
    ary = sPowerCaption.Split(" "c)

    ' One or two words stay as one line. Longer captions keep all but the last word together and
    ' put the last word on its own line, e.g. "AC 200V 1phase" gives {"AC 200V", "1phase"}.
    If ary.Count <= 2 Then
      getControllerSupplyText = {sPowerCaption}
      Exit Function
    End If

    Dim s As String = ""
    For i As Integer = 0 To ary.Count - 2
      If i <> 0 Then
        s &= " "
      End If
      s &= ary(i)
    Next
    Dim s2 As String = ary.Last
    getControllerSupplyText = {s, s2}

  End Function
  ''' <summary>
  ''' 集中管理コントローラーが電源アダプターかどうかを返す
  ''' テキストで識別
  ''' </summary>
  ''' <param name="master"></param>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Private Function ControllerIsPowerAdapter(ByVal master As FixedCentralController) As Boolean

    ' The comparison is against the whole caption, so a caption that merely contains the adapter
    ' text does not match.
    Return master.PowerCaption = PowerAdpterCaption

  End Function

#End Region


#Region "ボタンスイッチ"

  ''' <summary>
  ''' 下流にある接続機器を配置する
  ''' </summary>
  ''' <param name="sysShapeDic">配管/機器とシェイプの辞書</param>
  ''' <param name="currentNode">起点ノード</param>
  Private Sub AddAccessories(sysShapeDic As Dictionary(Of CadUnitLinkTree.CadNode, SdoShape), currentNode As CadUnitLinkTree.CadNode)


    ' 冷媒管
    Dim dic As New Dictionary(Of SdoShape, List(Of SdoShape))
    ' Walks the whole tree from currentNode, filling dic with pipe shape to placed-symbol lists.
    Me.AddPmvkitAndBallValve(sysShapeDic, currentNode, dic)

    ' 線と子供の辞書項目から、冷媒管を追加する
    For Each item In dic

      Dim vtxCltList As New List(Of SdoPointCollection)
      Dim vtxClt As SdoPointCollection = Nothing
      ' vtxClt is created only once, so the points of consecutive segments chain into the same
      ' piece until a symbol cuts it.
      For Each ln As SdoLine In item.Key.GetAllLineList
        If vtxClt Is Nothing Then
          vtxClt = New SdoPointCollection
          vtxCltList.Add(vtxClt)
        End If


        vtxClt.Add(ln.P1)
        vtxClt.Add(ln.P2)

        Dim dist As New Dictionary(Of Double, SdoShape)
        For Each s As SdoShape In item.Value
          ' A symbol belongs to this segment when the span between its two connect points overlaps
          ' the segment.
          If Belnedex.DrawingObjects.SdoTools.LineOverlap(ln.P1, ln.P2, s.FunctionPoints(0).Location, s.FunctionPoints(1).Location) Then
            ' Keys are the Y of connect point 0, so two overlapping symbols at the same height
            ' make Add throw ArgumentException.
            dist.Add(s.FunctionPoints(0).Location.Y, s)
          End If
        Next
        If dist.Any Then
          ' 高い位置の子から追加する
          Dim key() As Double = dist.Keys.ToArray
          ' Descending Y order handles the highest symbol first; each cut ends the current piece
          ' at connect point 0 and starts a new piece from connect point 1 to P2.
          Array.Sort(key)
          Array.Reverse(key)

          For Each i As Double In key
            ' Removal uses the last index, so the piece's current end point gives way to the
            ' symbol's first connect point.
            vtxClt.Remove(vtxClt.Count - 1)
            vtxClt.Add(dist(i).FunctionPoints(0).Location)
            vtxClt = New SdoPointCollection
            vtxCltList.Add(vtxClt)
            vtxClt.Add(dist(i).FunctionPoints(1).Location)
            vtxClt.Add(ln.P2)
          Next
        End If
      Next
      ' With a single piece no symbol cut the pipe, and the original shape is left untouched.
      If vtxCltList.Count > 1 Then
        ' 冷媒管
        For Each clt In vtxCltList
          ' The first piece replaces the original pipe's vertices; each later piece becomes a new
          ' polyline on the refrigerant pipe layer.
          If clt.Equals(vtxCltList.First) Then
            item.Key.Vertexes.Clear()
            item.Key.Vertexes = clt
            item.Key.Refresh()
          Else
            Dim pl As SdoPolylineShape = item.Key.OwnerCollection.Page.Shapes.AddPolyline(-1)
            InitializeShape(pl, RefrigerantPipeLayerName)
            pl.Vertexes = clt
            pl.Refresh()

          End If
        Next
      End If

    Next

  End Sub

#Region "PMV追加ボタン"

  ''' <summary>
  ''' PMVKIT(小)及びボールバルブシェイプをページに追加する
  ''' </summary>
  ''' <param name="sysShapeDic">シェイプaと機器オブジェクトaの辞書</param>
  ''' <param name="currentNode">シェイプを追加する開始位置のノード</param>
  ''' <param name="lineShapes">流体と、子供たち、冷媒系を結ぶための辞書</param>
  Private Sub AddPmvkitAndBallValve(ByVal sysShapeDic As Dictionary(Of CadUnitLinkTree.CadNode, SdoShape) _
                                    , ByVal currentNode As CadUnitLinkTree.CadNode _
                                    , lineShapes As Dictionary(Of SdoShape, List(Of SdoShape)))

    'CADデータの基になったオブジェクトが存在しない場合は読み込まない
    If Not sysShapeDic.ContainsKey(currentNode) Then
      ' Returning here also skips the recursion at the end, so no descendant of an unmapped node
      ' is visited.
      Exit Sub
    End If

    Dim page As SdoPage = sysShapeDic(currentNode).OwnerCollection.Page
    Dim addShape As SdoShape = Nothing
    Dim lineTypeShape As SdoShape = Nothing
    If currentNode.ObjectType = ObjectTypeKeys.配管 Then
      Dim currentTube As Tube = DirectCast(currentNode.SystemObject, Tube)
      ' Ball valves are drawn only when the tube is flagged and piping is being displayed.
      If currentTube.BallValveConnected AndAlso
                 Me.ViewPiping Then
        'ボールバルブの場合

        lineTypeShape = sysShapeDic(currentNode)
        Dim angle1 As Double = 0
        ' The location is the midpoint of the pipe's longest segment. angle1 comes back as that
        ' segment's angle, or stays 0 when no segment contains the point.
        Dim locationBV As SdoPoint = GetLineTypeTextLocationOfLeftToRight(lineTypeShape, 0, Me._ballValveSize, angle1)
        addShape = Me.CreateBallValve(page, angle1)

        addShape.PinType = SdoShapePinTypes.CenterMiddle
        addShape.Pin = locationBV
        addShape.Refresh()

      End If
    ElseIf currentNode.ObjectType = ObjectTypeKeys.室内機 Then
      Dim indoor As IndoorUnit = DirectCast(currentNode.SystemObject, IndoorUnit)
      If indoor.PMVConnect Then
        ' PMV接続の場合、そのユニットが接続元として持っているPMVKitオブジェクトを取得
        Dim pmvKiths As PmvKit = Nothing
        ' The first kit owned by this indoor unit is taken.
        For Each kit As PmvKit In indoor.TubingSystem.PMVKits
          If kit.OwnerIndoorUnit.Key = indoor.Key Then
            pmvKiths = kit
            Exit For
          End If
        Next

        ' PMV接続情報が存在している場合は、PMVKITシェイプを追加
        If pmvKiths Is Nothing = False Then
          ' ぶら下がっている機器のKeyを取得
          Dim nextNode As CadUnitLinkTree.CadNode = currentNode.InItems(0)
          Dim locationPMV As SdoPoint = New SdoPoint
          ' 接続機器から、配置する高さを決定する

          Const pmvLength As Double = 250.0
          ' Default vertical offset is 250. It becomes 58 when the pipe below leads to a solenoid
          ' or shut-off valve, and 43 when that pipe also shows a ball valve.
          Dim maxYoffset As Double = pmvLength

          If nextNode.ObjectType = ObjectTypeKeys.配管 AndAlso
                     nextNode.InItems.Any Then

            Dim nextTube As Tube = DirectCast(nextNode.SystemObject, Tube)

            If nextNode.InItems(0).ObjectType = ObjectTypeKeys.電磁弁 OrElse nextNode.InItems(0).ObjectType = ObjectTypeKeys.シャットオフバルブ Then
              maxYoffset = 58
              If nextTube.BallValveConnected AndAlso
                           Me.ViewPiping Then
                maxYoffset -= 15
              End If
            End If

          End If


          Dim unitShape As SdoShape = sysShapeDic(currentNode)
          ' Placing on a mapped pipe sets lineTypeShape, which later registers the kit for pipe
          ' splitting. The fallback at the unit's left edge registers nothing.
          If nextNode.ObjectType = ObjectTypeKeys.配管 AndAlso
                     sysShapeDic.ContainsKey(nextNode) Then
            lineTypeShape = sysShapeDic(nextNode)
            ' X comes from the second-to-last vertex of the pipe shape, which needs at least two
            ' vertices.
            Dim pt As SdoPoint = lineTypeShape.Vertexes.Item(lineTypeShape.Vertexes.Count - 2)
            locationPMV = New SdoPoint(pt.X, unitShape.Pin.Y + maxYoffset)
            addShape = Me.CreatePmvKit(page)

            addShape.PinType = SdoShapePinTypes.CenterMiddle
            addShape.Pin = locationPMV
            addShape.Refresh()
            CreateText(page, pmvKiths, addShape, UnitLayerName)

          Else
            locationPMV = New SdoPoint(unitShape.Pin.X - unitShape.Width / 2, unitShape.Pin.Y + maxYoffset)

            addShape = Me.CreatePmvKit(page)

            addShape.PinType = SdoShapePinTypes.CenterMiddle
            addShape.Pin = locationPMV
            addShape.Refresh()
            CreateText(page, pmvKiths, addShape, UnitLayerName)

          End If

          If Me.ViewWiring Then

            ' Control wire from the kit: 22 across and 10 down, then to the unit's Y, adjusted by
            ' ProcessPointList before being applied.
            Dim polShape As SdoShape = page.Shapes.AddPolyline(-1)
            Dim vertexles As New List(Of SdoPoint)
            vertexles.Add(New SdoPoint(addShape.Pin))
            vertexles.Add(New SdoPoint(addShape.Pin.X + 22, addShape.Pin.Y - 10))
            vertexles.Add(New SdoPoint(addShape.Pin.X + 22, unitShape.Pin.Y))
            ProcessPointList(addShape, unitShape, vertexles)
            polShape.Vertexes.AddRange(vertexles)
            InitializeShape(polShape, ControlWiringLayerName)
            polShape.Refresh()

          End If

        End If

      End If
    End If


    ' Only symbols that have a pipe shape are recorded. Several symbols on one pipe share one
    ' list.
    If Not lineTypeShape Is Nothing AndAlso
       Not addShape Is Nothing Then
      If Not lineShapes.ContainsKey(lineTypeShape) Then
        lineShapes.Add(lineTypeShape, New List(Of SdoShape))
      End If
      lineShapes(lineTypeShape).Add(addShape)
    End If


    ' Depth-first over OutItems, sharing the same dictionary.
    For Each childnode As CadUnitLinkTree.CadNode In currentNode.OutItems
      ' 子供のノードに対し、自身の処理を再帰的に適用する
      Me.AddPmvkitAndBallValve(sysShapeDic, childnode, lineShapes)
    Next
  End Sub

  ''' <summary>
  ''' 線の左端に置くことが前提の文字の配置座標を返す
  ''' </summary>
  ''' <param name="lineTypeShape">線分タイプシェイプ</param>
  ''' <param name="lineToSpace">線から文字シェイプまでの距離</param>
  ''' <param name="textSize">文字のサイズ</param>
  ''' <returns>文字列を配置する座標</returns>
  ''' <remarks>暫定処理。座標を本当に直線のベクトルデータを参照して求める必要あり</remarks>
  Public Shared Function GetLineTypeTextLocationOfLeftToRight(lineTypeShape As SdoShape, lineToSpace As Double, textSize As SdoSize, ByRef angle As Double) As SdoPoint

    Dim locationPt As New SdoPoint(0, 0)
    ' For lines and polylines the point is the midpoint of the longest segment; any other shape
    ' uses its bounding-rectangle centre.
    If TypeOf lineTypeShape Is SdoLineShape OrElse TypeOf lineTypeShape Is SdoPolylineShape Then

      Dim pLine As SdoLine = lineTypeShape.Vertexes.GetMaxDistanceLine(False)
      ' fontSize is 0, so both offset branches below leave the midpoint unchanged.
      Dim fontSize As Single = 0 ' 若干の文字のサイズを加味

      Dim locationPt2 As SdoPoint = pLine.GetMiddlePoint
      Dim angle2 As Double = SdoMath.RepairDegrees(SdoMath.Degrees(pLine.GetAngle))


      ' Near-vertical angles (between 45 and 135 degrees, or between 225 and 315) offset in X; all
      ' other angles offset in Y.
      If (angle2 > 45 AndAlso angle2 < 135) OrElse (angle2 > 225 AndAlso angle2 < 315) Then
        locationPt.X = locationPt2.X + fontSize / 2
        locationPt.Y = locationPt2.Y

      Else

        locationPt.X = locationPt2.X
        locationPt.Y = locationPt2.Y + fontSize / 2

      End If

    Else
      locationPt = lineTypeShape.RectRegion.Center
    End If


    ' 各頂点の位置の線分のスロープより、配置文字の角度を決定
    For Each line As SdoLine In lineTypeShape.GetAllLineList
      ' 与えられた座標と線分の各線が、与えられた幅(この場合、線分の幅)で連結している場合、線分の角度を返す
      If (Tube.PointOnLine(locationPt, line.P1, line.P2, lineTypeShape.LineWidth)) Then
        angle = SdoMath.RepairDegrees(SdoMath.Degrees(line.GetAngle))
        Exit For
      End If

    Next

    Return locationPt
  End Function

  ''' <summary>
  ''' PMVKITの図形を作成する
  ''' </summary>
  ''' <param name="page">描画シェイプを作成するページ</param>
  ''' <returns>PMVKitシェイプ</returns>
  Private Function CreatePmvKit(page As SdoPage) As SdoShape
    Dim lineList As New SdoShapeList

    ' ------ PMVKit(小) ------ '
    ' 円
    Dim sdoCircleShape As SdoCircleShape = page.Shapes.AddCircle(New SdoPoint(0, 0), _pmvKithSize.Width / 2, -1)
    lineList.Add(sdoCircleShape)
    InitializeShape(sdoCircleShape, UnitLayerName)

    Dim circleStartPointE1, circleEndPointE1 As SdoPoint
    Dim pt As SdoPoint
    Dim shape As SdoShape

    ' 円内の線
    ' -- 45°、225°
    pt = New SdoPoint(0, 0)
    ' The 45–225 and 135–315 diameters together draw an X inside the circle.
    circleStartPointE1 = SdoTools.GetCircleOnPoint(pt, _pmvKithSize.Width / 2, SdoMath.Radians(45))
    pt = New SdoPoint(0, 0)
    circleEndPointE1 = SdoTools.GetCircleOnPoint(pt, _pmvKithSize.Width / 2, SdoMath.Radians(225))

    shape = page.Shapes.AddLine(circleStartPointE1, circleEndPointE1, -1)
    InitializeShape(shape, UnitLayerName)
    shape.Refresh()
    lineList.Add(shape)
    ' -- 135°、315°
    pt = New SdoPoint(0, 0)
    circleStartPointE1 = SdoTools.GetCircleOnPoint(pt, _pmvKithSize.Width / 2, SdoMath.Radians(135))
    pt = New SdoPoint(0, 0)
    circleEndPointE1 = SdoTools.GetCircleOnPoint(pt, _pmvKithSize.Width / 2, SdoMath.Radians(315))

    shape = page.Shapes.AddLine(circleStartPointE1, circleEndPointE1, -1)
    InitializeShape(shape, UnitLayerName)
    shape.Refresh()
    lineList.Add(shape)

    '円で囲う
    sdoCircleShape.Closed = True
    sdoCircleShape.Refresh()

    ' Connect points at ±Height/2 on the Y axis; AddAccessories reads them as indices 0 and 1 to
    ' cut the pipe.
    Dim G1 As SdoShape = page.Shapes.AddGroup(lineList, -1)
    G1.FunctionPoints.Add(SdoFunctionPointTypes.ConnectPoint, 0, _pmvKithSize.Height / 2, 0, False, False, "")
    G1.FunctionPoints.Add(SdoFunctionPointTypes.ConnectPoint, 0, -_pmvKithSize.Height / 2, 0, False, False, "")
    G1.Refresh()

    Return G1

  End Function

  ''' <summary>
  ''' ボールバルブ図形を作成する
  ''' </summary>
  ''' <param name="page">描画シェイプを作成するページ</param>
  ''' <param name="lineAngle">配管の角度</param>
  ''' <returns>ボールバルブシェイプ</returns>
  Private Function CreateBallValve(page As SdoPage, lineAngle As Double) As SdoShape

    Dim polylineShape As SdoPolylineShape

    '90度しか描かない Polylineオブジェクトを作成
    polylineShape = page.Shapes.AddRightAnglePolylineShape(-1)
    InitializeShape(polylineShape, UnitLayerName)

    '点を4点(中心から)追加
    polylineShape.Vertexes.Add(New SdoPoint(-_ballValveSize.Width / 2, _ballValveSize.Height / 2))
    polylineShape.Vertexes.Add(New SdoPoint(_ballValveSize.Width / 2, -_ballValveSize.Height / 2))
    polylineShape.Vertexes.Add(New SdoPoint(_ballValveSize.Width / 2, _ballValveSize.Height / 2))
    polylineShape.Vertexes.Add(New SdoPoint(-_ballValveSize.Width / 2, -_ballValveSize.Height / 2))

    ' Connect points at the middles of the left and right edges, where the pipe is cut.
    polylineShape.FunctionPoints.Add(SdoFunctionPointTypes.ConnectPoint, -_ballValveSize.Width / 2, 0, 0, False, False, "")
    polylineShape.FunctionPoints.Add(SdoFunctionPointTypes.ConnectPoint, _ballValveSize.Width / 2, 0, 0, False, False, "")


    '閉じる　イメージは砂時計
    polylineShape.Closed = True

    ' A zero angle leaves the default orientation, so a horizontal pipe keeps the valve unrotated.
    If lineAngle <> 0 Then polylineShape.Angle = lineAngle

    polylineShape.Refresh()

    Return (polylineShape)

  End Function

#End Region

#End Region

End Class
