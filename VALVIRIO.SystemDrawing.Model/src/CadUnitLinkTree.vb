' Builds a simplified connection graph of CadNode objects over a piping system's objects, keyed by
' each system object, and answers queries over it. Calculate clears the dictionary, then walks
' downstream from the single outdoor unit, or, when there are several outdoor units, walks from
' the main tube both upstream and downstream. It then adds unlinked nodes for leak detector
' interfaces, ventilators and ERV kits. In the downstream walk, a tube that follows a tube is
' merged into the first tube's node, and a riser is replaced by its branch (sometimes with its
' tube) or passed through. The static helpers and the CadNode methods read the finished graph,
' stepping through tube nodes to reach the nearest non-tube neighbours.
Imports Belnedex.DrawingObjects
''' <summary>
''' CADデータから読み込んだ配管システムデータのノードとして存在するユニット系オブジェクト間のネットワークを保持するツリー
''' </summary>
''' <remarks></remarks>
Public Class CadUnitLinkTree
  Implements IDisposable

  '#Region "フィールド"
  Private _ts As TubingSystem = Nothing
  ''' <summary>
  ''' Maps each system object that received its own node to that node. Objects merged into a
  ''' neighbour, such as follow-on tubes and risers, have no entry, so GetNode returns Nothing for
  ''' them.
  ''' </summary>
  Private _nodeDic As Dictionary(Of ISystemObject, CadNode) = Nothing
  '#End Region

  '#Region "コンストラクタ"
  ''' <summary>
  ''' コンストラクタ
  ''' </summary>
  ''' <param name="ts"></param>
  ''' <remarks></remarks>
  Public Sub New(ts As TubingSystem)
    ' The tree starts empty, so NodeDic and GetNode give nothing useful until Calculate has run.
    _ts = ts
    _nodeDic = New Dictionary(Of ISystemObject, CadNode)
  End Sub
  '#End Region

  '#Region "プロパティ"
  ''' <summary>
  ''' ノードディクショナリ取得
  ''' </summary>
  ''' <value></value>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Public ReadOnly Property NodeDic As Dictionary(Of ISystemObject, CadNode)
    Get
      ' Returns the live dictionary rather than a copy; after Dispose it is Nothing.
      Return _nodeDic
    End Get
  End Property
  '#End Region

  '#Region "パブリックメソッド"
  ''' <summary>
  ''' ツリー計算処理（必ず1度は実行してください）
  ''' </summary>
  ''' <remarks></remarks>
  Public Sub Calculate()
    '内部ツリーを消去しておく
    _nodeDic.Clear()

    ' With no outdoor units there is no piping walk, and only the standalone equipment below is
    ' added.
    If _ts.OutdoorUnits.Count > 0 Then
      If _ts.OutdoorUnits.Count = 1 Then
        ' A single outdoor unit is the root; it has no predecessor, so it gets a node and the
        ' downstream walk reaches the rest of the network from it.
        Dim unit = _ts.OutdoorUnits.ItemAt(0)
        UpdateNextNode(unit)
      Else
        'メイン配管を取得する
        If Not _ts.MainTube Is Nothing Then
          Dim mainTube = _ts.MainTube
          ' With several outdoor units the main tube is the meeting point. The upstream walk
          ' reaches each outdoor unit through InItems, then the downstream walk finds the main
          ' tube's existing node through GetNode and continues from it. If MainTube is Nothing, no
          ' piping node is built at all.
          UpdatePrevNode(mainTube)
          UpdateNextNode(mainTube)
        End If

      End If
    End If

    ' These are added as nodes with no links, unless the piping walk already created a node for
    ' the same object.
    If _ts.LeakDetectorIFs.Count > 0 Then
      For Each item In _ts.LeakDetectorIFs
        If (GetNode(item) Is Nothing) Then
          CreateNode(item)
        End If
      Next
    End If

    ' A missing collection for this text key means that kind of equipment is skipped.
    If (Not _ts.OwnerCollection.ItemOfText("Ventilators") Is Nothing) Then
      For Each item In _ts.OwnerCollection.ItemOfText("Ventilators").Ventilators
        If (GetNode(item) Is Nothing) Then
          CreateNode(item)
        End If
      Next

    End If
    If (Not _ts.OwnerCollection.ItemOfText("ERV") Is Nothing) Then
      For Each item In _ts.OwnerCollection.ItemOfText("ERV").ERVKits
        If (GetNode(item) Is Nothing) Then
          CreateNode(item)
        End If
      Next
    End If
  End Sub
  '#End Region

  '#Region "IDisposable 実装"
  ''' <summary>
  ''' Dispose
  ''' </summary>
  ''' <remarks></remarks>
  Public Sub Dispose() Implements IDisposable.Dispose

    ' Disposes the shape attached to each node, not the system object's own Shape. Afterwards the
    ' dictionary is Nothing, so calling Calculate or GetNode on this instance throws.
    For Each key In _nodeDic.Keys
      Dim node = _nodeDic(key)

      If Not node.Shape Is Nothing Then
        node.Shape.Dispose()
        node.Shape = Nothing
      End If
    Next
    _nodeDic.Clear()
    _nodeDic = Nothing
  End Sub
  '#End Region

  '#Region "非パブリックメソッド"
  ''' <summary>
  ''' ネクスト接続方向へのネットワーク再計算
  ''' </summary>
  ''' <param name="item">起点 ISystemObject</param>
  ''' <remarks></remarks>
  Private Sub UpdateNextNode(item As ISystemObject)
    ' One visited-tube list is created per walk and shared by every recursive call, so a tube
    ' reached by a second path is walked only the first time.
    Dim loopCheckTbl As New List(Of Object)
    UpdateNextNode(item, Nothing, loopCheckTbl)
  End Sub
  ''' <summary>
  ''' ネクスト接続方向へのネットワーク再計算
  ''' </summary>
  ''' <param name="item">起点 ISystemObject</param>
  ''' <param name="preNode">接続先（遡り側） CadNode</param>
  ''' <remarks></remarks>
  Private Sub UpdateNextNode(item As ISystemObject, preNode As CadNode, loopCheckTbl As List(Of Object))
    Dim node As CadNode = Nothing

    ' A riser never gets a node of its own. If it has a Branch, the Branch's node stands in for
    ' it. When its first InItem is itself a riser with a Branch, the riser's Tube also gets a
    ' node, placed between preNode and the Branch node. Without a Branch the riser is transparent,
    ' and its OutItems attach to preNode.
    If (item.ObjectType = ObjectTypeKeys.立ち管) Then

      Dim skipped As Boolean = False 'Branchのない立ち管をスキップしたことを記録するフラグ
      Dim riserItem As Riser = CType(item, Riser)
      If (Not riserItem.Branch Is Nothing) Then

        '子管が別の立ち管である場合（2段以上の立ち管）
        If (Not riserItem.Tube Is Nothing) AndAlso riserItem.InItems.Count > 0 Then
          'The Tube of this Riser is the first InItem: COOL-HEAT (with CADNODE)
          Dim childRiser As Riser = TryCast(riserItem.InItems(0), Riser)
          If Not childRiser Is Nothing Then
            If Not childRiser.Branch Is Nothing Then
              'if cool-heat Tube has a branch
              node = GetNode(riserItem.Tube)

              If node Is Nothing Then node = CreateNode(riserItem.Tube)
              '連続する場合（接続元（遡り側）を接続してなるべく省略する）
              If Not preNode Is Nothing Then
                ' Links are appended without checking for an existing one, so both lists are
                ' updated together to keep each link visible from both ends.
                preNode.OutItems.Add(node)
                node.InItems.Add(preNode)
              End If
              '次のつながり元を今の立上りにする(preNode はCOOL-HEAT tube)
              preNode = node
              skipped = True
            End If
          End If
        End If


        ' Example: preNode T, riser R with Tube U and Branch B, whose first InItem is a riser with
        ' a Branch. The links become T→U→B, and R's OutItems are walked with B as their
        ' predecessor.
        node = GetNode(riserItem.Branch)
        If (node Is Nothing) Then node = CreateNode(riserItem.Branch)
        '連続する場合（接続元（遡り側）を接続してなるべく省略する）
        If (Not preNode Is Nothing) Then
          preNode.OutItems.Add(node)
          node.InItems.Add(preNode)
        End If
        skipped = True
      End If

      '分岐がない場合
      If skipped = False Then
        ' preNode may be Nothing here; the riser's children are then walked as roots with no
        ' upstream link.
        node = preNode
      End If

      '今回の接続可能物でなければパス
    ElseIf item.ObjectType = ObjectTypeKeys.配管 AndAlso Not preNode Is Nothing _
        AndAlso preNode.ObjectType = ObjectTypeKeys.配管 Then
      node = preNode

    Else
      ' Every other object gets a node, including a tube that starts the walk or follows a
      ' non-tube. An existing node is reused, so an object reached by several paths keeps one node
      ' with several InItems.
      node = GetNode(item)
      If (node Is Nothing) Then node = CreateNode(item)

      If (Not preNode Is Nothing) Then
        preNode.OutItems.Add(node)
        node.InItems.Add(preNode)
      End If
    End If
    For Each tube As ISystemObject In item.OutItems
      ' Only tubes are recorded in the visited list. Units, branches and risers can be entered
      ' again from other paths, though their node is reused.
      If tube.ObjectType = ObjectTypeKeys.配管 Then
        ' Only the repeated tube is skipped; the remaining OutItems of this item are still walked.
        If loopCheckTbl.Contains(tube) Then
          '無限ループ対応。ループは切る。
          Continue For
        Else
          loopCheckTbl.Add(tube)
        End If
      End If

      ' node may be a merged predecessor rather than this item's own node; it becomes the upstream
      ' link for each child.
      UpdateNextNode(tube, node, loopCheckTbl)
    Next
  End Sub
  ''' <summary>
  ''' ネクスト接続方向へのネットワーク再計算
  ''' </summary>
  ''' <param name="item">起点 ISystemObject</param>
  ''' <param name="preNode">接続先（遡り側） CadNode</param>
  ''' <remarks></remarks>
  Private Sub UpdateNextNode(item As ISystemObject, preNode As CadNode)
    ' Same mapping as the three-argument overload, but it recurses into every OutItem without
    ' keeping a list of visited tubes.
    Dim node As CadNode = Nothing

    If (item.ObjectType = ObjectTypeKeys.立ち管) Then

      Dim skipped As Boolean = False 'Branchのない立ち管をスキップしたことを記録するフラグ
      Dim riserItem As Riser = CType(item, Riser)
      If (Not riserItem.Branch Is Nothing) Then

        '子管が別の立ち管である場合（2段以上の立ち管）
        If (Not riserItem.Tube Is Nothing) AndAlso riserItem.InItems.Count > 0 Then
          'The Tube of this Riser is the first InItem: COOL-HEAT (with CADNODE)
          Dim childRiser As Riser = TryCast(riserItem.InItems(0), Riser)
          If Not childRiser Is Nothing Then
            If Not childRiser.Branch Is Nothing Then
              'if cool-heat Tube has a branch
              node = GetNode(riserItem.Tube)

              If node Is Nothing Then node = CreateNode(riserItem.Tube)
              '連続する場合（接続元（遡り側）を接続してなるべく省略する）
              If Not preNode Is Nothing Then
                preNode.OutItems.Add(node)
                node.InItems.Add(preNode)
              End If
              '次のつながり元を今の立上りにする(preNode はCOOL-HEAT tube)
              preNode = node
              skipped = True
            End If
          End If
        End If


        node = GetNode(riserItem.Branch)

        If (node Is Nothing) Then node = CreateNode(riserItem.Branch)
        '連続する場合（接続元（遡り側）を接続してなるべく省略する）
        If (Not preNode Is Nothing) Then

          preNode.OutItems.Add(node)
          node.InItems.Add(preNode)
        End If
        skipped = True
      End If

      '分岐がない場合
      If skipped = False Then
        node = preNode
      End If

      '今回の接続可能物でなければパス
    ElseIf item.ObjectType = ObjectTypeKeys.配管 AndAlso Not preNode Is Nothing _
        AndAlso preNode.ObjectType = ObjectTypeKeys.配管 Then
      node = preNode

    Else
      node = GetNode(item)
      If (node Is Nothing) Then node = CreateNode(item)

      If (Not preNode Is Nothing) Then
        preNode.OutItems.Add(node)
        node.InItems.Add(preNode)
      End If
    End If

    For Each tube As ISystemObject In item.OutItems
      UpdateNextNode(tube, node)
    Next
  End Sub
  ''' <summary>
  ''' プレビュー（遡り）接続方向へのネットワーク再計算
  ''' </summary>
  ''' <param name="item"></param>
  ''' <remarks></remarks>
  Private Sub UpdatePrevNode(item As ISystemObject)
    ' The start object has no downstream neighbour, so its node gets no link at this level.
    UpdatePrevNode(item, Nothing)
  End Sub
  ''' <summary>
  ''' プレビュー（遡り）接続方向へのネットワーク再計算
  ''' </summary>
  ''' <param name="item"></param>
  ''' <remarks></remarks>
  Private Sub UpdatePrevNode(item As ISystemObject, nextNode As CadNode)
    ' Unlike the downstream walk, each object reached through InItems gets its own node here,
    ' including consecutive tubes and risers.
    Dim node As CadNode = GetNode(item)
    If (node Is Nothing) Then node = CreateNode(item)

    If (Not nextNode Is Nothing) Then
      ' The link runs against the walk: the object just reached is upstream, so its OutItems point
      ' to nextNode.
      node.OutItems.Add(nextNode)
      nextNode.InItems.Add(node)
    End If

    For Each tube As ISystemObject In item.InItems
      UpdatePrevNode(tube, node)
    Next
  End Sub
  ''' <summary>
  ''' リンク用インスタンスを作成
  ''' </summary>
  ''' <param name="linkObj"></param>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Private Function CreateNode(linkObj As ISystemObject) As CadNode
    ' A new CadNode is always built, but it is stored only when the key is absent. Callers check
    ' GetNode first, so in this class the returned node is the stored one.
    Dim node As CadNode = New CadNode(linkObj)

    If (Not _nodeDic.ContainsKey(linkObj)) Then
      _nodeDic.Add(linkObj, node)
    End If

    Return node
  End Function
  ''' <summary>
  ''' ユニットのリンクインスタンスを取得
  ''' </summary>
  ''' <param name="item"></param>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Public Function GetNode(item As ISystemObject) As CadNode
    Dim node As CadNode = Nothing

    ' Returns Nothing for objects that Calculate never reached or that were merged into a
    ' neighbour.
    If (_nodeDic.ContainsKey(item)) Then
      node = _nodeDic(item)
    End If

    Return node
  End Function
  ''' <summary>
  ''' CadUnitLinkTree.CadNode配列を取得
  ''' </summary>
  ''' <param name="item"></param>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Public Shared Function GetNonTubeInItemList(item As CadNode) As List(Of CadNode)
    ' Tube nodes are stepped through, giving the nearest non-tube upstream nodes.
    Return GetInItemList(Of Tube)(item)
  End Function
  ''' <summary>
  ''' CadUnitLinkTree.CadNode配列を取得
  ''' </summary>
  ''' <param name="item"></param>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Public Shared Function GetNonTubeOutItemList(item As CadNode) As List(Of CadNode)
    ' Tube nodes are stepped through, giving the nearest non-tube downstream nodes.
    Return GetOutItemList(Of Tube)(item)
  End Function
  ''' <summary>
  ''' CadUnitLinkTree.CadNode配列を取得
  ''' </summary>
  ''' <param name="item"></param>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Public Shared Function GetInItemList(Of TThroughItem As ISystemObject)(item As CadNode) As List(Of CadNode)
    Dim list As New List(Of CadNode)

    ' Depth-first: each upstream node whose SystemObject is a TThroughItem is replaced by its own
    ' upstream result. E.g. with A→Tube1→B and C→Tube2→B, GetInItemList(Of Tube)(B) gives [A, C].
    ' A TThroughItem node with no InItems contributes nothing, and duplicates are kept.
    For Each node As CadNode In item.InItems
      If (TypeOf node.SystemObject Is TThroughItem) Then
        list.AddRange(GetInItemList(Of TThroughItem)(node))
      Else
        list.Add(node)
      End If
    Next node

    Return list
  End Function
  ''' <summary>
  ''' CadUnitLinkTree.CadNode配列を取得
  ''' </summary>
  ''' <param name="item"></param>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Public Shared Function GetOutItemList(Of TThroughItem As ISystemObject)(item As CadNode) As List(Of CadNode)
    Dim list As New List(Of CadNode)

    ' Mirror of GetInItemList through OutItems; e.g. A→Tube1→Tube2→B gives [B] for A.
    For Each node As CadNode In item.OutItems
      If (TypeOf node.SystemObject Is TThroughItem) Then
        list.AddRange(GetOutItemList(Of TThroughItem)(node))
      Else
        list.Add(node)
      End If
    Next node

    Return list
  End Function
  '#End Region

  '#Region "CadNode クラス"
  ''' <summary>
  ''' CadNode クラス
  ''' </summary>
  ''' <remarks></remarks>
  Public Class CadNode
    '#Region "フィールド"
    Public ReadOnly SystemObject As ISystemObject = Nothing
    ''' <summary>
    ''' A shape attached to the node by other code. It is separate from the system object's own
    ''' Shape, and the tree's Dispose disposes it.
    ''' </summary>
    Private _Shape As SdoShape = Nothing
    '#End Region

    '#Region "プロパティ"
    ''' <summary>
    ''' ノードオブジェクト
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property Shape As SdoShape
      Get
        Return _Shape
      End Get
      Set(value As SdoShape)
        _Shape = value
      End Set
    End Property
    ''' <summary>
    ''' キー
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property Key As Integer
      Get
        ' Reads the linked object's key on every call.
        Return SystemObject.Key
      End Get
    End Property
    ''' <summary>
    ''' オブジェクトタイプ
    ''' </summary>
    Private _objectType As ObjectTypeKeys
    ''' <summary>
    ''' Captured once in the constructor. The tree walk and the pin-rectangle methods use this
    ''' cached value, while the GetFirst methods read SystemObject.ObjectType directly.
    ''' </summary>
    Public ReadOnly Property ObjectType() As ObjectTypeKeys
      Get
        Return _objectType
      End Get
    End Property
    ''' <summary>
    ''' 接続ノード配列（遡り側）
    ''' </summary>
    Private _inItems As List(Of CadNode)
    Public ReadOnly Property InItems() As List(Of CadNode)
      Get
        ' Upstream neighbours, filled by the tree walks.
        Return _inItems
      End Get
    End Property
    ''' <summary>
    ''' 接続ノード配列（下流側）
    ''' </summary>
    Private _outItems As List(Of CadNode)
    Public ReadOnly Property OutItems() As List(Of CadNode)
      Get
        Return _outItems
      End Get
    End Property
    '#End Region

    '#Region "コンストラクタ"
    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    ''' <param name="item">リンクする ISystemObject</param>
    ''' <remarks></remarks>
    Public Sub New(item As ISystemObject)
      Me.SystemObject = item
      ' item must not be Nothing, because its ObjectType is read here.
      _objectType = item.ObjectType

      _inItems = New List(Of CadNode)
      _outItems = New List(Of CadNode)
    End Sub
    '#End Region

    '#Region "オーバーライド"
    ''' <summary>
    ''' CadNode の現在の構成を文字列にして返します。
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides Function ToString() As String
      ' Example result: "[12]室内機, PrevNodes={[7]配管}, NextNodes={}".
      Dim text As String = ToNodeInfo(Me)
      Dim t As String = ""

      text += ", PrevNodes={"

      t = ""
      For Each node As CadNode In InItems
        ' t collects the neighbours separated by ", "; it is reset before the next-node list.
        t += If(t.Length = 0, "", ", ") + ToNodeInfo(node)
      Next

      text += t + "}"

      text += ", NextNodes={"

      t = ""
      For Each node As CadNode In OutItems
        t += If(t.Length = 0, "", ", ") + ToNodeInfo(node)
      Next

      text += t + "}"

      Return text
    End Function
    ''' <summary>
    ''' ノードインフォメーション(ToString用)
    ''' </summary>
    ''' <param name="item"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function ToNodeInfo(item As CadNode) As String
      If item.SystemObject Is Nothing Then Return "Nothing"
      Return "[" + item.SystemObject.Key.ToString + "]" + item.SystemObject.ObjectType.ToString
    End Function
    '#End Region

    '#Region "メソッド"
    ''' <summary>
    ''' SystemObject に対応する Belnedex.DrawingObjects.SdoShape インスタンスを取得します。 
    ''' </summary>
    ''' <param name="refSuccess">取得失敗時に False</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetSystemObjectShape(ByRef refSuccess As Boolean) As Belnedex.DrawingObjects.SdoShape
      If Me.SystemObject Is Nothing Then
        refSuccess = False
        Return Nothing
      End If

      ' refSuccess is set True before the type checks and reset only when no listed type matches.
      ' It can therefore be True together with a Nothing shape.
      refSuccess = True

      ' Each supported type exposes its own Shape, so the object is tested against seven types in
      ' turn, and the first match wins.
      If TypeOf (Me.SystemObject) Is OutdoorUnit Then
        Return DirectCast(Me.SystemObject, OutdoorUnit).Shape
      End If

      If TypeOf (Me.SystemObject) Is IndoorUnit Then
        Return DirectCast(Me.SystemObject, IndoorUnit).Shape
      End If

      If TypeOf (Me.SystemObject) Is Branch Then
        Return DirectCast(Me.SystemObject, Branch).Shape
      End If

      If TypeOf (Me.SystemObject) Is HeaderJoint Then
        Return DirectCast(Me.SystemObject, HeaderJoint).Shape
      End If

      If TypeOf (Me.SystemObject) Is FlowSelector Then
        Return DirectCast(Me.SystemObject, FlowSelector).Shape
      End If

      If TypeOf (Me.SystemObject) Is Reducer Then
        Return DirectCast(Me.SystemObject, Reducer).Shape
      End If

      If TypeOf (Me.SystemObject) Is Tube Then
        Return DirectCast(Me.SystemObject, Tube).Shape
      End If

      refSuccess = False
      Return Nothing
    End Function
    ''' <summary>
    ''' 第１接続先イメージシェイプを取得
    ''' </summary>
    ''' <param name="node"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetFirstOutItemsImageShape(Optional node As CadNode = Nothing) As Belnedex.DrawingObjects.SdoShape
      If node Is Nothing Then node = Me
      If node.SystemObject Is Nothing Then Return Nothing

      ' Tubes are stepped through by following only the first OutItem until a non-tube node is
      ' reached. Other outgoing links are ignored, and a tube with no OutItems yields Nothing.
      If node.SystemObject.ObjectType = ObjectTypeKeys.配管 Then
        If node.OutItems.Count <= 0 Then Return Nothing
        Return GetFirstOutItemsImageShape(node.OutItems(0))
      Else
        Dim result As Boolean = False
        ' The success flag is discarded, so an unsupported type and a missing shape both give
        ' Nothing.
        Return node.GetSystemObjectShape(result)
      End If
    End Function
    ''' <summary>
    ''' 第１接続先オブジェクトタイプを取得
    ''' </summary>
    ''' <param name="node"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetFirstOutItemsObjectType(Optional node As CadNode = Nothing) As ObjectTypeKeys
      If node Is Nothing Then node = Me
      If node.SystemObject Is Nothing Then Return ObjectTypeKeys.None

      ' Same first-OutItem walk as GetFirstOutItemsImageShape, returning the type of the first
      ' non-tube node, or None.
      If node.SystemObject.ObjectType = ObjectTypeKeys.配管 Then
        If node.OutItems.Count <= 0 Then Return ObjectTypeKeys.None

        Return GetFirstOutItemsObjectType(node.OutItems(0))
      Else
        Return node.SystemObject.ObjectType
      End If
    End Function
    ''' <summary>
    ''' 全接続先を取得
    ''' </summary>
    ''' <param name="rect"></param>
    ''' <param name="node"></param>
    ''' <remarks></remarks>
    Public Sub GetAllOutItemsIndoorUnitPinRect(ByRef rect As SdoRectRegion, Optional node As CadNode = Nothing)
      ' rect is passed ByRef so that every recursive call widens the caller's rectangle.
      If node Is Nothing Then node = Me
      If node.SystemObject Is Nothing Then Return

      ' Starting on an indoor unit includes only that unit's pin; the walk never continues past an
      ' indoor unit.
      If node.ObjectType = ObjectTypeKeys.室内機 Then
        Dim iUnit As IndoorUnit = TryCast(node.SystemObject, IndoorUnit)
        If iUnit IsNot Nothing Then
          ' A negative X1 marks an empty rectangle, so callers start with X1 < 0. The first pin
          ' sets all four edges, and later pins only widen them: pins (10,5) then (4,8) give X1=4,
          ' X2=10, Y1=5, Y2=8.
          If rect.X1 < 0 Then
            rect.X1 = DirectCast(iUnit.Shape, SdoShape).Pin.X
            rect.X2 = DirectCast(iUnit.Shape, SdoShape).Pin.X
            rect.Y1 = DirectCast(iUnit.Shape, SdoShape).Pin.Y
            rect.Y2 = DirectCast(iUnit.Shape, SdoShape).Pin.Y
          Else
            If rect.X1 > DirectCast(iUnit.Shape, SdoShape).Pin.X Then rect.X1 = DirectCast(iUnit.Shape, SdoShape).Pin.X
            If rect.X2 < DirectCast(iUnit.Shape, SdoShape).Pin.X Then rect.X2 = DirectCast(iUnit.Shape, SdoShape).Pin.X
            If rect.Y1 > DirectCast(iUnit.Shape, SdoShape).Pin.Y Then rect.Y1 = DirectCast(iUnit.Shape, SdoShape).Pin.Y
            If rect.Y2 < DirectCast(iUnit.Shape, SdoShape).Pin.Y Then rect.Y2 = DirectCast(iUnit.Shape, SdoShape).Pin.Y
          End If
        End If
      Else
        ' Non-indoor neighbours are searched recursively, so each path downstream contributes the
        ' indoor units it reaches first.
        For Each item In node.OutItems
          If item.ObjectType = ObjectTypeKeys.室内機 Then
            Dim iUnit As IndoorUnit = TryCast(item.SystemObject, IndoorUnit)
            If iUnit IsNot Nothing Then
              If rect.X1 < 0 Then
                rect.X1 = DirectCast(iUnit.Shape, SdoShape).Pin.X
                rect.X2 = DirectCast(iUnit.Shape, SdoShape).Pin.X
                rect.Y1 = DirectCast(iUnit.Shape, SdoShape).Pin.Y
                rect.Y2 = DirectCast(iUnit.Shape, SdoShape).Pin.Y
              Else
                If rect.X1 > DirectCast(iUnit.Shape, SdoShape).Pin.X Then rect.X1 = DirectCast(iUnit.Shape, SdoShape).Pin.X
                If rect.X2 < DirectCast(iUnit.Shape, SdoShape).Pin.X Then rect.X2 = DirectCast(iUnit.Shape, SdoShape).Pin.X
                If rect.Y1 > DirectCast(iUnit.Shape, SdoShape).Pin.Y Then rect.Y1 = DirectCast(iUnit.Shape, SdoShape).Pin.Y
                If rect.Y2 < DirectCast(iUnit.Shape, SdoShape).Pin.Y Then rect.Y2 = DirectCast(iUnit.Shape, SdoShape).Pin.Y
              End If
            End If
          Else
            GetAllOutItemsIndoorUnitPinRect(rect, item)
          End If
        Next item
      End If
    End Sub
    ''' <summary>
    ''' 第１接続元イメージシェイプを取得
    ''' </summary>
    ''' <param name="node"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetFirstInItemsImageShape(Optional node As CadNode = Nothing) As Belnedex.DrawingObjects.SdoShape
      ' Mirror of GetFirstOutItemsImageShape, stepping through tubes by their first InItem.
      If node Is Nothing Then node = Me
      If node.SystemObject Is Nothing Then Return Nothing

      If node.SystemObject.ObjectType = ObjectTypeKeys.配管 Then
        If node.InItems.Count <= 0 Then Return Nothing
        Return GetFirstInItemsImageShape(node.InItems(0))
      Else
        Dim result As Boolean = False
        Return node.GetSystemObjectShape(result)
      End If
    End Function
    ''' <summary>
    ''' 第１接続元オブジェクトタイプを取得
    ''' </summary>
    ''' <param name="node"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetFirstInItemsObjectType(Optional node As CadNode = Nothing) As ObjectTypeKeys
      If node Is Nothing Then node = Me
      If node.SystemObject Is Nothing Then Return ObjectTypeKeys.None

      ' Mirror of GetFirstOutItemsObjectType through the first InItem.
      If node.SystemObject.ObjectType = ObjectTypeKeys.配管 Then
        If node.InItems.Count <= 0 Then Return ObjectTypeKeys.None

        Return GetFirstInItemsObjectType(node.InItems(0))
      Else
        Return node.SystemObject.ObjectType
      End If
    End Function
    ''' <summary>
    ''' 全接続元を取得
    ''' </summary>
    ''' <param name="rect"></param>
    ''' <param name="node"></param>
    ''' <remarks></remarks>
    Public Sub GetAllInItemsIndoorUnitPinRect(ByRef rect As SdoRectRegion, Optional node As CadNode = Nothing)
      ' Mirror of GetAllOutItemsIndoorUnitPinRect through InItems, bounding the indoor units
      ' upstream of the node, with the same negative-X1 start rule.
      If node Is Nothing Then node = Me
      If node.SystemObject Is Nothing Then Return

      If node.ObjectType = ObjectTypeKeys.室内機 Then
        Dim iUnit As IndoorUnit = TryCast(node.SystemObject, IndoorUnit)
        If iUnit IsNot Nothing Then
          If rect.X1 < 0 Then
            rect.X1 = DirectCast(iUnit.Shape, SdoShape).Pin.X
            rect.X2 = DirectCast(iUnit.Shape, SdoShape).Pin.X
            rect.Y1 = DirectCast(iUnit.Shape, SdoShape).Pin.Y
            rect.Y2 = DirectCast(iUnit.Shape, SdoShape).Pin.Y
          Else
            If rect.X1 > DirectCast(iUnit.Shape, SdoShape).Pin.X Then rect.X1 = DirectCast(iUnit.Shape, SdoShape).Pin.X
            If rect.X2 < DirectCast(iUnit.Shape, SdoShape).Pin.X Then rect.X2 = DirectCast(iUnit.Shape, SdoShape).Pin.X
            If rect.Y1 > DirectCast(iUnit.Shape, SdoShape).Pin.Y Then rect.Y1 = DirectCast(iUnit.Shape, SdoShape).Pin.Y
            If rect.Y2 < DirectCast(iUnit.Shape, SdoShape).Pin.Y Then rect.Y2 = DirectCast(iUnit.Shape, SdoShape).Pin.Y
          End If
        End If
      Else
        For Each item In node.InItems
          If item.ObjectType = ObjectTypeKeys.室内機 Then
            Dim iUnit As IndoorUnit = TryCast(item.SystemObject, IndoorUnit)
            If iUnit IsNot Nothing Then
              If rect.X1 < 0 Then
                rect.X1 = DirectCast(iUnit.Shape, SdoShape).Pin.X
                rect.X2 = DirectCast(iUnit.Shape, SdoShape).Pin.X
                rect.Y1 = DirectCast(iUnit.Shape, SdoShape).Pin.Y
                rect.Y2 = DirectCast(iUnit.Shape, SdoShape).Pin.Y
              Else
                If rect.X1 > DirectCast(iUnit.Shape, SdoShape).Pin.X Then rect.X1 = DirectCast(iUnit.Shape, SdoShape).Pin.X
                If rect.X2 < DirectCast(iUnit.Shape, SdoShape).Pin.X Then rect.X2 = DirectCast(iUnit.Shape, SdoShape).Pin.X
                If rect.Y1 > DirectCast(iUnit.Shape, SdoShape).Pin.Y Then rect.Y1 = DirectCast(iUnit.Shape, SdoShape).Pin.Y
                If rect.Y2 < DirectCast(iUnit.Shape, SdoShape).Pin.Y Then rect.Y2 = DirectCast(iUnit.Shape, SdoShape).Pin.Y
              End If
            End If
          Else
            GetAllInItemsIndoorUnitPinRect(rect, item)
          End If
        Next item
      End If
    End Sub
    '#End Region
  End Class
  '#End Region
End Class
