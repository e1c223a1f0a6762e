' Holds grid-layout helpers and FlexAir drawing routines used by the CAD export page.
' BlockCollection maps grid points to BlockObject cells, and its helpers read rows back or place
' outdoor units column by column. DrawFlexAirStandUnitDetailPipeLine takes an indoor unit's node,
' finds its simplified piping node in _flexAirPipingNodeDic, draws one polyline per outgoing pipe
' and labels each with DrawFlexAirDecideTubeText. GetFlexAirUnitGroupData gives each FlexAir unit
' slot a GroupLineType, using GetFlexAirStandShapeCheckPoint to rank follower shapes by position.
' Each drawing routine reads the page-level _systemItem document settings, layer names and font.
Imports JR.Utility.ControlQuery
Imports Belnedex.CadDrawing
Imports Belnedex.DrawingObjects

Imports VALVIRIO.SystemDrawing.Model.ACETExtensions

Partial Public Class CadDataExportPage

#Region "定数"

#End Region

#Region "フィールド"

#End Region
#Region "クラス"

    Private Class FsSvOptLDI

        ''' <summary>
        ''' Both flags come from the caller; UvLineY starts at 0 and OtherShapes starts as a new
        ''' empty list, so callers can add shapes without a null check.
        ''' </summary>
        Public Sub New(IsUpperSide As Boolean, nearIndoorUnit As Boolean)
            Me.IsUpperSide = IsUpperSide
            Me.NearIndoorUnit = nearIndoorUnit
            Me.UvLineY = 0
            Me.OtherShapes = New SdoShapeList
        End Sub

        Public Property IsUpperSide As Boolean

        Public Property NearIndoorUnit As Boolean

        Public Property UvLineY As Double

        Public Property OtherShapes As SdoShapeList

    End Class

    ''' <summary>
    ''' One grid cell of a BlockCollection, holding at most one unit node and a fixed set of branch
    ''' node slots.
    ''' </summary>
    Public Class BlockObject

        Public Property BranchItems() As CadUnitLinkTree.CadNode()

        Public Property UnitItem As CadUnitLinkTree.CadNode

        Public Sub New()

            ' ReDim with upper bound 60 gives 61 slots, indexes 0 to 60, all initially Nothing;
            ' GetItemWithRow skips the empty ones.
            ReDim _BranchItems(60)

        End Sub

    End Class

    Partial Public Class BlockCollection
        Inherits Dictionary(Of Point, BlockObject)

#Region "Field"

        ''' <summary>
        ''' Maps each placed node to the block coordinate it sits at; GetItemWithRow uses it to find
        ''' the row of a node.
        ''' </summary>
        Private _sysItemPointDic As Dictionary(Of CadUnitLinkTree.CadNode, Point)

        ''' <summary>
        ''' 現在のブロック座標
        ''' </summary>
        Private _currentBlockPoint As Point

        ''' <summary>
        ''' 配置をブロックセットで表した時の各座席が座っている分岐の段数を格納する。
        ''' </summary>
        Private _branchLevel As Integer

        ' 最大列
        Private _maxX As Integer

        ''' <summary>流調弁のノード／ブロック座標関連Dictionary</summary>
        Private _nodeFlowSelectorDic As Dictionary(Of CadUnitLinkTree.CadNode, FlowSelector)

        ''' <summary>現在取り扱い中の流調弁</summary>
        Private _nowFlowSelector As FlowSelector

        ''' <summary>元弁のノード／ブロック座標関連Dictionary</summary>
        Private _nodeShutoffValveDic As Dictionary(Of CadUnitLinkTree.CadNode, ShutoffValve)

        ''' <summary>現在取り扱い中の元弁</summary>
        Private _nowShutoffValve As ShutoffValve

#End Region

#Region "Constractor"

        ''' <summary>
        ''' Starts an empty layout at the default point with branch level 0 and empty lookup tables.
        ''' </summary>
        Public Sub New()
            _currentBlockPoint = New Point()
            _sysItemPointDic = New Dictionary(Of CadUnitLinkTree.CadNode, Point)
            _branchLevel = 0
            _nodeFlowSelectorDic = New Dictionary(Of CadUnitLinkTree.CadNode, FlowSelector)
            _nowFlowSelector = Nothing
            _nodeShutoffValveDic = New Dictionary(Of CadUnitLinkTree.CadNode, ShutoffValve)
            _nowShutoffValve = Nothing
        End Sub

        ''' <summary>
        ''' Copies the position and branch level from source and starts with its own empty
        ''' node-to-point table. The flow selector and shutoff valve tables are the same dictionary
        ''' instances the source's read-only properties return, so entries added through either
        ''' collection appear in both. The "current" valve and selector are reset to Nothing.
        ''' </summary>
        Public Sub New(source As BlockCollection)
            _currentBlockPoint = source.CurrentBlockPoint
            _sysItemPointDic = New Dictionary(Of CadUnitLinkTree.CadNode, Point)
            _branchLevel = source.BranchLevel
            _nodeFlowSelectorDic = source.NodeFlowSelectorDic
            _nowFlowSelector = Nothing
            _nodeShutoffValveDic = source.NodeShutoffValveDic
            _nowShutoffValve = Nothing
        End Sub

#End Region

#Region "Property"

        Public Property CurrentBlockPoint() As Point
            Get
                Return _currentBlockPoint
            End Get
            Set
                _currentBlockPoint = Value
            End Set
        End Property

        Public Property BranchLevel() As Integer
            Get
                Return _branchLevel
            End Get
            Set
                _branchLevel = Value
            End Set
        End Property

        ''' <summary>
        ''' Exposes the node-to-point table itself, so callers can replace it or add to it directly.
        ''' </summary>
        Public Property SysItemPointDic() As Dictionary(Of CadUnitLinkTree.CadNode, Point)
            Get
                Return _sysItemPointDic
            End Get
            Set
                _sysItemPointDic = Value
            End Set
        End Property

        Public ReadOnly Property NodeFlowSelectorDic() As Dictionary(Of CadUnitLinkTree.CadNode, FlowSelector)
            Get
                Return _nodeFlowSelectorDic
            End Get
        End Property

        Public ReadOnly Property NodeShutoffValveDic() As Dictionary(Of CadUnitLinkTree.CadNode, ShutoffValve)
            Get
                Return _nodeShutoffValveDic
            End Get
        End Property

        ''' <summary>
        ''' Collects every node sitting in the same grid row as node, scanning columns 0 through
        ''' _maxX from left to right. Within each occupied cell the unit item comes first, then
        ''' non-empty branch slots in index order. Example: node at (2,5) with cells (0,5) and (2,5)
        ''' filled gives the items of (0,5) followed by those of (2,5). A node that was never
        ''' registered yields an empty list, not Nothing.
        ''' </summary>
        Public Function GetItemWithRow(node As CadUnitLinkTree.CadNode) As List(Of CadUnitLinkTree.CadNode)
            ' The function name is used as the result variable, so the list is returned even when
            ' the early check fails.
            GetItemWithRow = New List(Of CadUnitLinkTree.CadNode)
            If _sysItemPointDic.ContainsKey(node) Then

                Dim checkPoint = _sysItemPointDic(node)
                ' Cells are looked up by constructing each point in the row; missing cells are
                ' skipped, so gaps in a row are allowed.
                For indexX As Integer = 0 To Me._maxX
                    Dim nextPoint = New Point(indexX, checkPoint.Y)

                    If Me.ContainsKey(nextPoint) Then
                        Dim blockObj = Me.Item(nextPoint)
                        If blockObj.UnitItem IsNot Nothing Then
                            GetItemWithRow.Add(blockObj.UnitItem)
                        End If

                        For index As Integer = 0 To blockObj.BranchItems.Length - 1
                            If blockObj.BranchItems(index) IsNot Nothing Then
                                GetItemWithRow.Add(blockObj.BranchItems(index))
                            End If
                        Next
                    End If
                Next
            End If
        End Function

        ''' <summary>
        ''' 指定ノードに接続する室外機を鎖状につながる分岐管の部分をスキップしながらブロックオブジェクトに配置する。
        ''' </summary>
        ''' <param name="currentItem"></param>
        Public Sub SetAllBlockOutdoorUnits(currentItem As CadUnitLinkTree.CadNode)

            ' Recursive walk: from the non-tube outlets of currentItem, only 分岐菅 nodes with more
            ' than one inlet are placed. Each 室外機 found behind them is placed one block to the
            ' right of the previous one.
            For Each node In CadUnitLinkTree.GetNonTubeOutItemList(currentItem)

                If node.ObjectType = ObjectTypeKeys.分岐菅 AndAlso
                        node.InItems.Count > 1 Then
                    ' The joining branch itself takes the current block before any outdoor unit is
                    ' moved right of it.
                    SetCurrentBlock(node)

                    For Each nextItem In CadUnitLinkTree.GetNonTubeInItemList(node)

                        ' Skips the inlet we arrived from, so the walk does not place currentItem
                        ' again.
                        If nextItem IsNot currentItem Then

                            If nextItem.ObjectType = ObjectTypeKeys.分岐菅 Then
                                ' A branch one level further in is looked through rather than
                                ' placed. Each 室外機 behind it is placed and then used as a new
                                ' root, so chains of branches keep extending to the right.
                                For Each targetItem In CadUnitLinkTree.GetNonTubeInItemList(nextItem)
                                    If targetItem.ObjectType = ObjectTypeKeys.室外機 Then
                                        MoveBlockPoint(BlockMoveTypes.Right)
                                        SetCurrentBlock(targetItem)

                                        SetAllBlockOutdoorUnits(targetItem)
                                    End If
                                Next
                            Else
                                ' An outdoor unit directly on the inlet is placed but not recursed
                                ' into.
                                If nextItem.ObjectType = ObjectTypeKeys.室外機 Then
                                    MoveBlockPoint(BlockMoveTypes.Right)
                                    SetCurrentBlock(nextItem)
                                End If
                            End If
                        End If
                    Next
                End If
            Next
        End Sub

#End Region

    End Class

#End Region
#Region "Method"

#Region " FlexAir用枝管分流マルチ関連メソッド "
    ''' <summary>
    ''' FlexAir連結管 単段系統図 分流マルチ：連結菅描画
    ''' </summary>
    ''' <param name="sysShapeDic"></param>
    ''' <param name="currentNode"></param>
    ''' <param name="startPoint"></param>
    Private Function DrawFlexAirStandUnitDetailPipeLine(page As SdoPage, sysShapeDic As Dictionary(Of CadUnitLinkTree.CadNode, SdoShape),
                                                         currentNode As CadUnitLinkTree.CadNode, startPoint As SdoPoint) As Boolean

        ' FlexAir 分流マルチ判定
        If _systemItem.FlexAirMultiDetails = False Then Return False
        ' 処理対象でないノードなら処理を終了
        If currentNode Is Nothing OrElse currentNode.ObjectType <> ObjectTypeKeys.室内機 Then Return False

        ' 表示詳細が単段連結管以外ならば終了
        Dim iu = TryCast(currentNode.SystemObject, IndoorUnit)
        ' Detail drawing applies only when the unit's master division type equals _intervals. A
        ' unit with no master division passes this check.
        If iu IsNot Nothing AndAlso iu.MasterDivision IsNot Nothing AndAlso iu.MasterDivision.TypeEnum <> _intervals Then
            Return False
        End If

        ' The indexer requires currentNode to have a shape in sysShapeDic; a missing key throws
        ' rather than returning False.
        Dim nodeShape = sysShapeDic(currentNode)
        Dim cNodeSimple As CadNodeSimple = Nothing
        If _flexAirPipingNodeDic.ContainsKey(nodeShape) Then
            cNodeSimple = _flexAirPipingNodeDic(nodeShape)
        End If

        ' Without a simplified piping node there is nothing to route, so the caller is told
        ' nothing was drawn.
        If cNodeSimple Is Nothing Then Return False

        ' 各FlexAirユニットへ向かう呼び管を直前の分岐形状から順番に処理する。
        ' 分岐数－1だけ処理する（最遠ユニットは分岐しない）
        If iu.FlexAirUseBranch = GlobalModule.FlexAirConectPattern.Connection Then
            ' Chained pattern: the loop runs FlexAirUnits.Count - 1 times, walking one branch
            ' further down the chain each pass. Example: 4 units gives passes uNo = 0, 1, 2.
            For uNo As Integer = 0 To iu.FlexAirUnits.Count - 2
                ' countLine restarts at 0 on each pass. It picks the branch function point (2,
                ' then 1) and offsets the tube label position for each indoor-unit outlet of the
                ' current branch.
                Dim countLine As Integer = 0
                For Each nodeSimpleOutItem As CadNodeSimple In cNodeSimple.OutItems
                    Dim points As New List(Of SdoPoint)

                    ' A new polyline is created for every outlet, even when the outlet type
                    ' matches neither case and the vertex list stays empty.
                    Dim polyShape = page.Shapes.AddPolyline(-1)
                    InitializeShape(polyShape, RefrigerantPipeLayerName)

                    ' Branch-to-branch pipe is a straight two-point line from function point 1 of
                    ' this branch to function point 0 of the next. Its label uses tube position 5
                    ' + uNo, so pass 0 uses position 5, pass 1 position 6.
                    If nodeSimpleOutItem.ObjectType = ObjectTypeKeys.分岐菅 Then
                        points.Add(cNodeSimple.Shape.FunctionPoints.Item(1).Location)
                        points.Add(nodeSimpleOutItem.Shape.FunctionPoints.Item(0).Location)
                        ' 呼び管リスト文字列を描画する。
                        DrawFlexAirDecideTubeText(page,
                                                  iu,
                                                  CType(5 + uNo, GlobalModule.FlexAirTubePos),
                                                  points(0),
                                                  points(1))

                    ElseIf nodeSimpleOutItem.ObjectType = ObjectTypeKeys.室内機 Then
                        ' vPoints starts with the corner point at the branch outlet's X and the
                        ' unit's Y. ProcessPointList may then replace or extend it; only
                        ' vPoints(1) is reused below.
                        Dim vPoints = New List(Of SdoPoint)
                        vPoints.Add(New SdoPoint(
                            cNodeSimple.Shape.FunctionPoints.Item(2 - countLine).Location.X,
                            nodeSimpleOutItem.Shape.FunctionPoints.Item(0).Location.Y))
                        vPoints.Add(nodeSimpleOutItem.Shape.FunctionPoints.Item(0).Location)

                        ' 必要に応じて逃げルートを追加(避対象なしの場合は先頭点を上書き)
                        ProcessPointList(Nothing, nodeSimpleOutItem.Shape, vPoints)

                        ' The indoor-unit pipe has three vertices: the branch outlet, a corner
                        ' straight across at the unit's Y, then the unit end taken from vPoints.
                        ' The label sits between the corner and the unit end.
                        points.Add(cNodeSimple.Shape.FunctionPoints.Item(2 - countLine).Location)
                        points.Add(New SdoPoint(
                            cNodeSimple.Shape.FunctionPoints.Item(2 - countLine).Location.X,
                            nodeSimpleOutItem.Shape.FunctionPoints.Item(0).Location.Y))
                        points.Add(vPoints(1))
                        ' 呼び管リスト文字列を描画する。
                        DrawFlexAirDecideTubeText(page,
                                                  iu,
                                                  CType(1 + uNo + countLine, GlobalModule.FlexAirTubePos),
                                                  points(1),
                                                  points(2))
                        ' Example on pass 0: the first indoor outlet uses function point 2 and
                        ' label position 1, the second uses function point 1 and label position 2.
                        countLine += 1
                    End If

                    For Each point In points
                        polyShape.Vertexes.Add(point)
                    Next
                    polyShape.Refresh()
                Next
                ' Steps down the chain along the first outlet. If there are no outlets the same
                ' node is reused on the next pass.
                If cNodeSimple.OutItems.Count >= 1 Then
                    cNodeSimple = cNodeSimple.OutItems(0)
                End If
            Next
        Else
            ' Non-chained pattern: every outlet comes from the same node, one polyline per unit,
            ' and countLine selects function point 1 + countLine and label position 1 + countLine.
            Dim countLine As Integer = 0

            For Each nodeSimpleOutItem As CadNodeSimple In cNodeSimple.OutItems
                Dim points As New List(Of SdoPoint)

                Dim addY As Double = 8.0
                ' Each line turns at a distance of half the node width plus 8 per remaining unit,
                ' so earlier lines turn further out and lines do not overlap. Example: width 40
                ' and 4 units gives space 52 for the first line, then 44, 36 and 28.
                Dim space As Double = (cNodeSimple.Shape.Width * 0.5) + (addY * (iu.FlexAirUnits.Count - countLine))

                ' 必要に応じて逃げルートを追加(避対象なしの場合は先頭点を上書き)
                Dim vPoints = New List(Of SdoPoint)
                vPoints.Add(New SdoPoint(
                    cNodeSimple.Shape.FunctionPoints.Item(1 + countLine).Location.X + space,
                    nodeSimpleOutItem.Shape.FunctionPoints.Item(0).Location.Y))
                vPoints.Add(nodeSimpleOutItem.Shape.FunctionPoints.Item(0).Location)
                ProcessPointList(Nothing, nodeSimpleOutItem.Shape, vPoints)

                Dim polyShape = page.Shapes.AddPolyline(-1)
                InitializeShape(polyShape, RefrigerantPipeLayerName)

                ' Four vertices: the outlet, a point moved right by space at the outlet's Y, a
                ' point at the same X and the unit's Y, and the unit end taken from vPoints(1).
                points.Add(cNodeSimple.Shape.FunctionPoints.Item(1 + countLine).Location)
                points.Add(New SdoPoint(cNodeSimple.Shape.FunctionPoints.Item(1 + countLine).Location.X + space, cNodeSimple.Shape.FunctionPoints.Item(1 + countLine).Location.Y))
                points.Add(New SdoPoint(cNodeSimple.Shape.FunctionPoints.Item(1 + countLine).Location.X + space, nodeSimpleOutItem.Shape.FunctionPoints.Item(0).Location.Y))
                points.Add(vPoints(1))

                For Each point In points
                    polyShape.Vertexes.Add(point)
                Next
                polyShape.Refresh()

                ' 呼び管リスト文字列を描画する。
                DrawFlexAirDecideTubeText(page,
                                          iu,
                                          CType(1 + countLine, GlobalModule.FlexAirTubePos),
                                          points(2),
                                          points(3))
                ' Advancing countLine after the label keeps the function point, the turn distance
                ' and the tube label position in step for the next outlet.
                countLine += 1
            Next
        End If

        ' True tells the caller the FlexAir detail pipes were drawn for this unit.
        Return True
    End Function

    ''' <summary>
    ''' 枝分かれしている流れを戻してくれる
    ''' </summary>
    ''' <param name="rootNode"></param>
    ''' <returns></returns>
    Private Function GetFlexAirUnitConnectNode(rootNode As CadNodeSimple, unitIndex As Integer) As CadNodeSimple

        ' Walks down a chain of simplified nodes to the branch serving a given unit. A branch root
        ' is advanced unitIndex times along OutItems(0), and each step is taken only while the
        ' first outlet is itself a 分岐菅. Example: unitIndex 2 returns the second branch below the
        ' root, or the last branch reached if the chain ends earlier.
        If rootNode Is Nothing Then Return Nothing

        Dim node As CadNodeSimple = Nothing

        If rootNode.ObjectType = ObjectTypeKeys.分岐菅 Then

            ' On index 0 node is still Nothing, so the first iteration only selects the root. A
            ' negative unitIndex skips the loop and returns Nothing.
            For index As Integer = 0 To unitIndex
                If node Is Nothing Then
                    node = rootNode
                Else
                    If node.OutItems.Count >= 1 Then
                        If node.OutItems(0).ObjectType = ObjectTypeKeys.分岐菅 Then
                            node = node.OutItems(0)
                        End If
                    End If
                End If

            Next
        ElseIf rootNode.ObjectType = ObjectTypeKeys.ヘッダー Then

            ' A ヘッダー root serves every unit itself, so it is returned whatever unitIndex is. Any
            ' other node type gives Nothing.
            node = rootNode
        End If

        Return node

    End Function
    ''' <summary>
    ''' 呼び管の種類を表す文字列を図面に描く。
    ''' </summary>
    ''' <param name="page"></param>
    ''' <param name="iu"></param>
    ''' <param name="tubePoint"></param>
    ''' <param name="tubePin1"></param>
    ''' <param name="tubePin2"></param>
    ''' <returns></returns>
    Private Function DrawFlexAirDecideTubeText(page As SdoPage,
                                               iu As IndoorUnit,
                                               tubePoint As GlobalModule.FlexAirTubePos,
                                               tubePin1 As SdoPoint,
                                               tubePin2 As SdoPoint) As SdoTextShape

        Dim text As String = ""

        ' The tube data is looked up by the position enum; the caller passes values cast from
        ' integers such as 1 + countLine or 5 + uNo.
        Dim tube As IndoorUnit.FlexAirTube = iu.FlexAirInnerTubes.Item(tubePoint)

        ' The length is converted from the base unit into the document's display unit with its
        ' unit text.
        Dim lenText As String = _systemItem.Document.UnitSetting.BaseUnitToUnitWithUnitText(GlobalModule.PhysicalUnitType.Length, tube.Length, False, False)
        Dim sucText As String = FixedDatas.GetPipeDiameterText(_systemItem.Document, tube.SuctionSize, True)
        Dim liquidText As String = FixedDatas.GetPipeDiameterText(_systemItem.Document, tube.LiquidSize, True)

        ' With pipe lengths shown, the label has two lines: the length, then liquid size "-"
        ' suction size.
        If _systemItem.Document.Properties.ShowPipeLength Then
            text = lenText & ControlChars.NewLine & liquidText & "-" & sucText
        Else
            text = liquidText & "-" & sucText
        End If

        'ピンポイント決定
        Dim pinPoint As SdoPoint = New SdoPoint((tubePin1.X + tubePin2.X) * 0.5, (tubePin1.Y + tubePin2.Y) * 0.5)
        Dim pinType As SdoShapePinTypes = SdoShapePinTypes.CenterMiddle
        ' Only the two branch-to-branch positions switch the anchor from CenterMiddle to
        ' RightMiddle.
        If tubePoint = GlobalModule.FlexAirTubePos.BrabchToBranchUpper OrElse tubePoint = GlobalModule.FlexAirTubePos.BrabchToBranchLower Then
            pinType = SdoShapePinTypes.RightMiddle
        End If

        ' The text goes on the pipe-size layer with the page font at a fixed height of 13. Refresh
        ' is called after the properties are set.
        Dim textShape As SdoTextShape = page.Shapes.AddText(pinPoint.X, pinPoint.Y, text, -1)
        InitializeShape(textShape, PipeSizeLayerName)
        textShape.TextFontName = _textFontName
        textShape.TextFontHeight = 13
        textShape.PinType = pinType
        textShape.Refresh()
        Return textShape
    End Function
    ''' <summary>
    ''' FlexAirユニットのグルーピング状態データーの取得
    ''' </summary>
    ''' <param name="iu">対象室内機</param>
    ''' <param name="shapeList">同一連結管美に配置される全室内機の守護</param>
    ''' <returns></returns>
    Private Function GetFlexAirUnitGroupData(iu As IndoorUnit, shapeList As List(Of SdoShape)) As FlexAirUnitGroupData()

        ' 1段連結管は4ユニットのため
        If iu Is Nothing Then Return Nothing

        ' A fixed array of 4 entries, indexes 0 to 3. Slots beyond FlexAirUnits.Count stay
        ' Nothing, and more than 4 units would overflow the index.
        Dim flexUnitDataAry As FlexAirUnitGroupData() = New FlexAirUnitGroupData(3) {}
        For index = 0 To CInt(flexUnitDataAry.Count - 1)
            flexUnitDataAry(index) = Nothing
        Next
        For index As Integer = 0 To iu.FlexAirUnits.Count - 1
            ' FlexAirUnitPos values are 1-based, so array index 0 maps to position 1.
            Dim flexAirPos = CType(1 + index, GlobalModule.FlexAirUnitPos)
            Dim flexAirUnit = iu.FlexAirUnits(flexAirPos)
            flexUnitDataAry(index) = New FlexAirUnitGroupData()
            flexUnitDataAry(index).State = flexAirUnit.GroupState
            flexUnitDataAry(index).Name = flexAirUnit.GroupName
            ' Units without a group name keep line type None; only named units go through the
            ' neighbour checks below.
            flexUnitDataAry(index).DrawLineType = GroupLineType.None

            If Not String.IsNullOrEmpty(flexAirUnit.GroupName) Then

                Dim prevUnit As IndoorUnit.FlexAirUnit = Nothing
                Dim existPrevSameGroup As Boolean = False
                Dim existPrevSameHeader As Boolean = False
                Dim existPrevFollower As Boolean = False

                Dim nextUnit As IndoorUnit.FlexAirUnit = Nothing
                Dim existNextSameGroup As Boolean = False
                Dim existNextSameHeader As Boolean = False
                Dim existNextFollwer As Boolean = False

                ' 前・後のステータスを確認する。
                ' 前
                For i As Integer = index - 1 To 0 Step -1
                    prevUnit = iu.FlexAirUnits(CType(1 + i, GlobalModule.FlexAirUnitPos))
                    If prevUnit Is Nothing Then Continue For

                    If prevUnit.GroupName = flexAirUnit.GroupName AndAlso
                        prevUnit.GroupState = GlobalModule.GroupControlStats.Follwer Then
                        ' 同一グループフォロアが存在する
                        existPrevFollower = True
                    End If

                    If i = index - 1 Then  ' 隣接グループ
                        If prevUnit.GroupName = flexAirUnit.GroupName Then
                            ' 同一グループ
                            existPrevSameGroup = True
                        End If
                        If prevUnit.GroupState = GlobalModule.GroupControlStats.Header Then
                            ' 同一ヘッダ
                            existPrevSameHeader = True
                        End If
                    End If
                Next
                ' 後方
                For i As Integer = index + 1 To iu.FlexAirUnits.Count - 1
                    nextUnit = iu.FlexAirUnits(CType(1 + i, GlobalModule.FlexAirUnitPos))
                    If nextUnit Is Nothing Then Continue For

                    If nextUnit.GroupName = flexAirUnit.GroupName AndAlso
                        nextUnit.GroupState = GlobalModule.GroupControlStats.Follwer Then
                        ' 同一グループフォロアが存在する
                        existNextFollwer = True
                    End If

                    If i = index + 1 Then  ' 隣接グループの場合
                        If nextUnit.GroupName = flexAirUnit.GroupName Then
                            ' 同一グループ
                            existNextSameGroup = True
                        End If
                        If nextUnit.GroupState = GlobalModule.GroupControlStats.Header Then
                            ' 同一ヘッダ
                            existNextSameHeader = True
                        End If
                    End If
                Next

                ' 種別ごとの描画線種の切り分け
                If flexAirUnit.GroupState = GlobalModule.GroupControlStats.Header Then
                    ' A header connects straight to the next unit only when that unit is in its
                    ' group and no follower of the group comes earlier. Example: A(Header,G1)
                    ' followed by B(Follower,G1) gives A NextConnect. Otherwise the header jumps.
                    If existNextSameGroup = True And existPrevFollower = False Then
                        flexUnitDataAry(index).DrawLineType = GroupLineType.NextConnect
                    Else
                        flexUnitDataAry(index).DrawLineType = GroupLineType.NextJump
                    End If
                Else
                    ' Non-header units with the next unit in the same group pick between jump and
                    ' connect from the neighbours' header states and the presence of followers on
                    ' either side.
                    If existNextSameGroup Then
                        If existPrevSameGroup Then
                            If existNextSameHeader Then
                                flexUnitDataAry(index).DrawLineType = GroupLineType.NextJump
                            Else
                                If existPrevSameHeader And existPrevFollower Then
                                    flexUnitDataAry(index).DrawLineType = GroupLineType.PrevJumpNextConnect
                                Else
                                    flexUnitDataAry(index).DrawLineType = GroupLineType.NextConnect
                                End If
                            End If
                        Else
                            If existNextSameHeader Then
                                If existNextFollwer Then
                                    flexUnitDataAry(index).DrawLineType = GroupLineType.PrevJumpNextJump
                                Else
                                    flexUnitDataAry(index).DrawLineType = GroupLineType.PrevJump
                                End If
                            Else
                                If existPrevSameHeader And existPrevFollower Then
                                    flexUnitDataAry(index).DrawLineType = GroupLineType.PrevJump
                                Else
                                    flexUnitDataAry(index).DrawLineType = GroupLineType.PrevJumpNextConnect
                                End If
                            End If
                        End If
                    Else
                        ' No same-group next neighbour: a follower draws a jump back only if it is
                        ' the leading follower of its group among all shapes in shapeList.
                        Dim isDrawPrevJump As Boolean = False
                        ' フォロアの場合でも、次のユニットが自社でない場合にはPrevジャンプ。ただし表示用なのでPrevだけが理由では不要な末端ジャンプを行わない
                        If flexAirUnit.GroupState = GlobalModule.GroupControlStats.Follwer Then
                            Dim shapes As New List(Of SdoShape)
                            ' Indoor units and ventilators both count when tagged as followers of
                            ' this group name. Other tag types are ignored.
                            For Each shape In shapeList
                                Dim sIu = TryCast(shape.Tag, IndoorUnit)
                                If sIu IsNot Nothing Then
                                    If sIu.IsCheckGroupStatus(flexAirUnit.GroupName, GlobalModule.GroupControlStats.Follwer) Then
                                        shapes.Add(shape)
                                    End If
                                Else
                                    Dim v = TryCast(shape.Tag, Ventilator)
                                    If v IsNot Nothing AndAlso v.GroupName = flexAirUnit.GroupName AndAlso
                                        v.GroupControl = GlobalModule.GroupControlStats.Follwer Then
                                        shapes.Add(shape)
                                    End If
                                End If
                            Next
                            ' Follower shapes are ordered by the Y of their check point. Only
                            ' those sharing the smallest Y compete, and the one with the largest X
                            ' wins; on equal X the first one kept by the sort stays selected.
                            Dim sortedShapes = shapes.OrderBy(Function(item) GetFlexAirStandShapeCheckPoint(item).Y)
                            If sortedShapes.Count >= 1 Then
                                ' 左で最も先頭を選ぶ
                                Dim currentY = GetFlexAirStandShapeCheckPoint(sortedShapes(0)).Y
                                ' Starting at -1000 means the first shape with X above -1000 is
                                ' selected. If no X exceeds it, index 0 stays selected.
                                Dim maxX As Double = -1000
                                Dim selectIndex As Integer = 0
                                Dim counter As Integer = 0
                                For Each shape In sortedShapes
                                    If currentY <> GetFlexAirStandShapeCheckPoint(shape).Y Then
                                        Exit For
                                    End If

                                    If maxX < GetFlexAirStandShapeCheckPoint(shape).X Then
                                        selectIndex = counter
                                        maxX = GetFlexAirStandShapeCheckPoint(shape).X
                                    End If
                                    counter += 1
                                Next
                                ' Compared by reference: the winning shape's tag must be this very
                                ' indoor unit.
                                If sortedShapes(selectIndex).Tag Is iu Then
                                    isDrawPrevJump = True
                                End If
                            End If
                        End If

                        If isDrawPrevJump AndAlso existNextFollwer = False Then
                            If existPrevSameGroup Then
                                ' A leading follower right after a same-group unit draws nothing,
                                ' unless that neighbour is a header and an earlier follower also
                                ' exists. Continue For skips to the next unit.
                                If Not existPrevSameHeader OrElse (existPrevSameHeader AndAlso Not existPrevFollower) Then
                                    flexUnitDataAry(index).DrawLineType = GroupLineType.None
                                    Continue For
                                End If
                            End If
                            flexUnitDataAry(index).DrawLineType = GroupLineType.PrevJump
                        Else
                            ' Without the leading-follower case, a unit continuing the group from
                            ' its previous neighbour jumps forward; otherwise it jumps both ways.
                            If existPrevSameGroup Then
                                flexUnitDataAry(index).DrawLineType = GroupLineType.NextJump
                            Else

                                flexUnitDataAry(index).DrawLineType = GroupLineType.PrevJumpNextJump

                                ' 自社に含まれてなく、自社管一段管内で前方向にフォロアがいない場合には描画用に描画をする
                                If _systemItem.Document.GroupNumberManager.IsControlWiringGroupKeyUsedOtherTubingSystem(flexAirUnit.GroupName) = False OrElse _systemItem.Document.GroupNumberManager.IsLastGroupingTubingSystem(flexAirUnit.GroupName, _systemItem) Then
                                    If isDrawPrevJump Then
                                        Dim IsOtherFollower As Boolean = True
                                        ' Any later unit with the same group name, whatever its
                                        ' state, keeps the both-ways jump.
                                        For j As Integer = index + 1 To iu.FlexAirUnits.Count - 1
                                            Dim nextFlexPos As GlobalModule.FlexAirUnitPos = CType(1 + j, GlobalModule.FlexAirUnitPos)
                                            If iu.FlexAirUnits(nextFlexPos).GroupName = flexAirUnit.GroupName Then
                                                IsOtherFollower = False
                                                Exit For
                                            End If
                                        Next
                                        If IsOtherFollower Then
                                            flexUnitDataAry(index).DrawLineType = GroupLineType.PrevJump
                                        End If
                                    End If
                                End If

                            End If
                        End If
                    End If
                End If

            End If
        Next
        ' Returned entries line up with FlexAirUnitPos minus 1. Unused slots are Nothing.
        Return flexUnitDataAry
    End Function
    ''' <summary>
    ''' 状態算出の為の対象座標を返す
    ''' </summary>
    ''' <param name="shape"></param>
    ''' <returns></returns>
    Private Function GetFlexAirStandShapeCheckPoint(shape As SdoShape) As SdoPoint
        ' Gives the point used to rank follower shapes in GetFlexAirUnitGroupData; a null shape
        ' returns Nothing.
        If shape Is Nothing Then Return Nothing
        Dim iu = TryCast(shape.Tag, IndoorUnit)
        If iu Is Nothing Then
            ' 室内機以外はピン
            Return shape.Pin
        Else
            ' Shapes that are not indoor units, and indoor units that are not FlexAir stand units,
            ' are ranked by their pin. FlexAir stand units are ranked by their centre.
            If iu.IsFlexAirStand = False Then
                Return shape.Pin
            End If
            ' 単段FlexAirだけがセンター/それ以外はピン
            Return shape.Center
        End If
    End Function


#End Region


#End Region

End Class
