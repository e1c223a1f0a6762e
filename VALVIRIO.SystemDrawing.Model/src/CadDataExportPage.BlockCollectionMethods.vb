' Lays out a piping tree for CAD export as a grid of blocks keyed by column (X) and row (Y). A
' recursive walk from SetAllBlockIndoorUnits, followed by SetOtherObject and SetLeakDetectorIF,
' gives each unit its own column through SetCurrentBlock and MoveBlockPoint. Branch devices are
' stored in the current column's BranchItems at the slot given by _branchLevel. The walk shares
' state across calls: the current block point, the branch level, the rightmost column reached in
' _maxX, and a pending flow selector or shutoff valve that is bound to the next node placed.
' ProcessBlocks runs after placement; when new lines are requested, it moves units onto each
' line's bottom row and folds columns past the first line back under the earlier lines.
Imports System.Drawing
Imports Belnedex.Cad.Drawing
Imports C1.Win.C1Command
Imports ST.Common

Partial Public Class CadDataExportPage

#Region "インナークラス"

    ''' <summary>
    ''' ブロック
    ''' </summary>
    ''' <remarks></remarks>
    Partial Public Class BlockCollection
        Inherits Dictionary(Of Point, BlockObject)

#Region "内部変数"

#End Region

#Region "public メソッド"

        ''' <summary>
        ''' 各分岐にぶら下がっている室内機をすべてブロック化する
        ''' </summary>
        ''' <param name="item">対象のオブジェクト</param>
        ''' <remarks></remarks>
        Public Sub SetAllBlockIndoorUnits(ByVal item As CadUnitLinkTree.CadNode)

            Dim currentBlockPoint As New Point(_currentBlockPoint.X, _currentBlockPoint.Y)
            ' The branch level on entry is kept so that the header and multi-branch selector cases
            ' can restore it after their children, and so that the second child of a branch pipe
            ' can restart from it.
            Dim branchLevel As Integer = _branchLevel
            Select Case item.ObjectType
                Case ObjectTypeKeys.分岐菅
                    SetCurrentBlock(item)

                    ' A flow selector or shutoff valve passed on the way here is bound to this
                    ' node and then cleared, so each one is attached to a single node.
                    If _nowFlowSelector IsNot Nothing Then
                        _nodeFlowSelectorDic.Add(item, _nowFlowSelector)
                        _nowFlowSelector = Nothing
                    End If
                    If _nowShutoffValve IsNot Nothing Then
                        _nodeShutoffValveDic.Add(item, _nowShutoffValve)
                        _nowShutoffValve = Nothing
                    End If

                    ' Each child is judged by looking one step further, at its first out item, so
                    ' the type of the node after the connecting item decides how the branch level
                    ' changes.
                    Dim nextItems As List(Of CadUnitLinkTree.CadNode) = CadDataExportPage.GetNextItemList(item)
                    For i As Integer = 0 To nextItems.Count - 1

                        If nextItems(i) IsNot Nothing Then
                            Dim cadItem As CadUnitLinkTree.CadNode = nextItems(i)
                            If cadItem.OutItems.Count > 0 Then
                                Dim nextCadItem As CadUnitLinkTree.CadNode = cadItem.OutItems(0)
                                If nextCadItem.ObjectType = ObjectTypeKeys.室内機 Then
                                    SetAllBlockIndoorUnits(cadItem)
                                ElseIf nextCadItem.ObjectType = ObjectTypeKeys.分岐菅 _
                                OrElse nextCadItem.ObjectType = ObjectTypeKeys.ヘッダー _
                                OrElse GetMoreThanOneFS(nextCadItem) _
                                OrElse GetMoreThanOneSV(nextCadItem) Then

                                    ' Only the first two children are descended here: the first
                                    ' raises the level by 2, and the second resets it to the entry
                                    ' level, so the two sub-branches sit at different heights. For
                                    ' example, entered at level 1, child 0 descends at 3 and child
                                    ' 1 at 1.
                                    If i = 0 Then
                                        ' 自動最適化モードでブランチの順番が若番から始まる場合を考慮した修正
                                        _branchLevel += 2
                                        SetAllBlockIndoorUnits(cadItem)
                                    ElseIf i = 1 Then
                                        _branchLevel = branchLevel
                                        SetAllBlockIndoorUnits(cadItem)
                                    End If
                                Else
                                    ' Any other following type is descended without changing the
                                    ' level.
                                    SetAllBlockIndoorUnits(cadItem)
                                End If
                            End If
                        End If
                    Next
                Case ObjectTypeKeys.ヘッダー

                    SetCurrentBlock(item)

                    If _nowFlowSelector IsNot Nothing Then
                        _nodeFlowSelectorDic.Add(item, _nowFlowSelector)
                        _nowFlowSelector = Nothing
                    End If
                    If _nowShutoffValve IsNot Nothing Then
                        _nodeShutoffValveDic.Add(item, _nowShutoffValve)
                        _nowShutoffValve = Nothing
                    End If
                    Dim head As HeaderJoint = CType(item.SystemObject, HeaderJoint)
                    If head.Shape IsNot Nothing Then
                        ' The level is raised according to the header's function point count: 5
                        ' gives 2, 6 gives 3 and 10 gives 7, while other counts leave it
                        ' unchanged.
                        If head.Shape.FunctionPoints.Count = 6 Then
                            ' 次が二箇所からのヘッダーブランチの場合、IU２台分の位置を次のIUの開始場所とする
                            _branchLevel += 3
                        ElseIf head.Shape.FunctionPoints.Count = 10 Then
                            _branchLevel += 7
                        ElseIf head.Shape.FunctionPoints.Count = 5 Then
                            _branchLevel += 2
                        End If
                    End If
                    Dim startX As Integer = CInt(ConvertValue.RoundDown(_currentBlockPoint.X / (ConstructionParam.BlockCount - 1), 0))

                    Dim nextItems As List(Of CadUnitLinkTree.CadNode) = CadDataExportPage.GetNextItemList(item)
                    ' Every child slot, even an empty one, lowers the level by one after its turn.
                    ' With a 6-point header entered at level 0, the children therefore start at
                    ' levels 3, 2, 1 and so on, and the entry level is restored at the end.
                    For i As Integer = 0 To nextItems.Count - 1

                        If nextItems(i) IsNot Nothing Then
                            Dim cadItem As CadUnitLinkTree.CadNode = nextItems(i)
                            SetAllBlockIndoorUnits(cadItem)
                        End If
                        _branchLevel -= 1
                    Next
                    _branchLevel = branchLevel
                Case ObjectTypeKeys.室内機

                    SetCurrentBlock(item)

                    If _nowFlowSelector IsNot Nothing Then
                        _nodeFlowSelectorDic.Add(item, _nowFlowSelector)
                        _nowFlowSelector = Nothing
                    End If
                    If _nowShutoffValve IsNot Nothing Then
                        _nodeShutoffValveDic.Add(item, _nowShutoffValve)
                        _nowShutoffValve = Nothing
                    End If
                    ' Each indoor unit takes its own column, so moving right after placing it
                    ' gives the next unit a fresh block.
                    MoveBlockPoint(BlockMoveTypes.Right)
                ' Pipes are not placed; the walk just follows the first outgoing node.
                Case ObjectTypeKeys.配管
                    If item.OutItems.Count > 0 Then
                        SetAllBlockIndoorUnits(item.OutItems(0))
                    End If
                Case ObjectTypeKeys.電磁弁
                    If item.OutItems.Count > 0 Then
                        ' A single flow selector is not placed itself; it is held as pending and
                        ' bound to the next node that is placed.
                        If CadDataExportPage.GetIsSingleFS(item) Then
                            _nowFlowSelector = CType(item.SystemObject, FlowSelector)
                            SetAllBlockIndoorUnits(item.OutItems(0))
                        Else
                            SetCurrentBlock(item)
                            Dim selector As FlowSelector = CType(item.SystemObject, FlowSelector)
                            ' A multi-branch selector raises the level by one less than its branch
                            ' count for 4, 6 and 8, and by 11 when the count equals _intervals. It
                            ' then visits its children with the same countdown as a header.
                            If selector.Master.BranchCount = 4 Then
                                _branchLevel += 3
                            ElseIf selector.Master.BranchCount = 6 Then
                                _branchLevel += 5
                            ElseIf selector.Master.BranchCount = 8 Then
                                _branchLevel += 7
                            ElseIf selector.Master.BranchCount = _intervals Then
                                _branchLevel += 11
                            End If
                            Dim startX As Integer = CInt(ConvertValue.RoundDown(_currentBlockPoint.X / (ConstructionParam.BlockCount - 1), 0))

                            Dim nextItems As List(Of CadUnitLinkTree.CadNode) = CadDataExportPage.GetNextItemList(item)
                            For i As Integer = 0 To nextItems.Count - 1

                                If nextItems(i) IsNot Nothing Then
                                    Dim cadItem As CadUnitLinkTree.CadNode = nextItems(i)
                                    SetAllBlockIndoorUnits(cadItem)
                                End If
                                _branchLevel -= 1
                            Next
                            _branchLevel = branchLevel
                        End If
                    End If
                Case ObjectTypeKeys.シャットオフバルブ
                    If item.OutItems.Count > 0 Then
                        ' A shutoff valve, like a single selector, is held as pending and bound to
                        ' the next placed node.
                        _nowShutoffValve = CType(item.SystemObject, ShutoffValve)
                        SetAllBlockIndoorUnits(item.OutItems(0))
                    End If
                ' These types end the walk at this node without placing anything.
                Case ObjectTypeKeys.全熱交換ユニット
                Case ObjectTypeKeys.氷蓄熱ユニット
                Case ObjectTypeKeys.トリプル
            End Select

            ' _maxX keeps the rightmost column reached so far; CreateOptimizationBranchDic scans
            ' columns up to it.
            If _maxX < _currentBlockPoint.X Then
                _maxX = _currentBlockPoint.X
            End If

        End Sub

        ''' <summary>
        ''' 全熱交換ユニットを追加する
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub SetOtherObject(ByVal ts As TubingSystem, ByVal tree As CadUnitLinkTree)

            ' For systems whose text is "Ventilators" or "ERV", each object from GetOtherObject
            ' gets its own column, in the order returned.
            If ts.Text = "Ventilators" OrElse ts.Text = "ERV" Then
                Dim others As List(Of ISystemObject) = CadDataExportPage.GetOtherObject(ts)
                For Each item As ISystemObject In others
                    SetCurrentBlock(tree.NodeDic(item))
                    MoveBlockPoint(BlockMoveTypes.Right)
                    If _maxX < _currentBlockPoint.X Then
                        _maxX = _currentBlockPoint.X
                    End If
                Next
            Else
                Dim controlWiringIndoorUnitList As New List(Of ISystemObject)
                Dim otherUnitList As New List(Of ISystemObject)
                ' A unit reached through more than one group is placed once, and MoveBlockPoint is
                ' called only for that first placement.
                For Each item1 As String In ts.Document.IndoorUnitGroups.Dict.Keys
                    ' Otherwise, units come from every control wiring group whose tubing system
                    ' list includes this system, and only 全熱交換ユニット and ERVKit units are placed.
                    If ts.Document.GroupNumberManager.GetControlWiringGroupKeyUsedTubingSystemList(item1).Contains(ts) Then
                        Dim indoorUnitList As List(Of ISystemObject) = ts.Document.GroupNumberManager.GetControlWiringGroupKeyUsedIndoorUnitList(item1)
                        For Each item4 As ISystemObject In indoorUnitList
                            If (item4.ObjectType = ObjectTypeKeys.全熱交換ユニット OrElse _
                            item4.ObjectType = ObjectTypeKeys.ERVKit) AndAlso _
                            Not controlWiringIndoorUnitList.Contains(item4) Then
                                controlWiringIndoorUnitList.Add(item4)
                                SetCurrentBlock(tree.NodeDic(item4))
                                MoveBlockPoint(BlockMoveTypes.Right)
                            End If
                        Next
                    End If
                Next
                If _maxX < _currentBlockPoint.X Then
                    _maxX = _currentBlockPoint.X
                End If
            End If

        End Sub

        Public Sub SetLeakDetectorIF(ByVal ts As TubingSystem, ByVal tree As CadUnitLinkTree)

            ' The query is deferred, so each enumeration below re-filters NodeDic, which happens
            ' once per floor on the building path.
            Dim leakDetectorIFList = (From xx As KeyValuePair(Of ISystemObject, CadUnitLinkTree.CadNode)
                In tree.NodeDic Where xx.Value.ObjectType = ObjectTypeKeys.LeakDetectorIF)

            ' In a building with floors, detectors are placed floor by floor from the lowest
            ' elevation up, one column each; a detector whose FloorKey matches no floor is not
            ' placed on this path.
            If ts.FloorStructure = GlobalModule.FloorStructureKey.Building AndAlso ts.Floors.Any Then
                For Each floorItem As Floor In ts.Floors.OrderBy(Function(item) item.Elevation)
                    For Each detectorPair As KeyValuePair(Of ISystemObject, CadUnitLinkTree.CadNode) In leakDetectorIFList
                        If CType(detectorPair.Key, LeakDetectorIF).FloorKey = floorItem.Key Then
                            SetCurrentBlock(detectorPair.Value)
                            MoveBlockPoint(BlockMoveTypes.Right)
                        End If
                    Next
                Next
            Else
                ' Without floors, detectors are placed in the order NodeDic enumerates them.
                For Each detectorPair As KeyValuePair(Of ISystemObject, CadUnitLinkTree.CadNode) In leakDetectorIFList
                    SetCurrentBlock(detectorPair.Value)
                    MoveBlockPoint(BlockMoveTypes.Right)
                Next
            End If

            If _maxX < _currentBlockPoint.X Then
                _maxX = _currentBlockPoint.X
            End If
        End Sub

        ''' <summary>
        ''' 現在のブロックを設定する
        ''' </summary>
        ''' <param name="item">対象のオブジェクト</param>
        ''' <remarks></remarks>
        Public Sub SetCurrentBlock(ByVal item As CadUnitLinkTree.CadNode)

            ' A node already present in _sysItemPointDic is left where it is.
            If Not _sysItemPointDic.ContainsKey(item) Then
                Dim targetBlock As CadDataExportPage.BlockObject = Nothing
                ' Blocks are shared per point: the block already at the current point is updated,
                ' and a new one is made only when none exists.
                Dim blockPoint As New Point(_currentBlockPoint.X, _currentBlockPoint.Y)
                If ContainsKey(blockPoint) Then
                    targetBlock = MyBase.Item(blockPoint)
                Else
                    targetBlock = New CadDataExportPage.BlockObject
                End If
                ' Units fill the block's single UnitItem slot, so a later unit at the same point
                ' replaces an earlier one. Branch devices go into BranchItems at the current
                ' _branchLevel, which must be a valid index of that array. Unlisted types change
                ' nothing, but the block is still stored.
                Select Case item.ObjectType
                    Case ObjectTypeKeys.室外機
                        targetBlock.UnitItem = item
                    Case ObjectTypeKeys.室内機
                        targetBlock.UnitItem = item
                    Case ObjectTypeKeys.全熱交換ユニット
                        targetBlock.UnitItem = item
                    Case ObjectTypeKeys.LeakDetectorIF
                        targetBlock.UnitItem = item
                    Case ObjectTypeKeys.分岐菅
                        targetBlock.BranchItems(_branchLevel) = item
                    Case ObjectTypeKeys.ヘッダー
                        targetBlock.BranchItems(_branchLevel) = item
                    Case ObjectTypeKeys.電磁弁
                        targetBlock.BranchItems(_branchLevel) = item
                    Case ObjectTypeKeys.シャットオフバルブ
                        targetBlock.BranchItems(_branchLevel) = item
                    Case ObjectTypeKeys.ERVKit
                        targetBlock.UnitItem = item
                End Select
                ' Remove followed by Add stores the block under the same key whether it is new or
                ' already present.
                If Not ContainsKey(blockPoint) Then
                    Add(blockPoint, targetBlock)
                Else
                    Remove(blockPoint)
                    Add(blockPoint, targetBlock)
                End If
            End If

        End Sub

        ''' <summary>
        ''' Arranges the blocks and, when isNewLine is False, returns this collection as it is. When
        ''' True, it first builds a branch-level map for ArrangeBlocks, then returns a new
        ''' collection with units moved to their line's bottom row and later lines shifted under
        ''' earlier ones.
        ''' </summary>
        Public Function ProcessBlocks(ByVal isNewLine As Boolean) As BlockCollection
            Dim newBlockDic As New Dictionary(Of Integer, List(Of Integer)())
            If isNewLine Then
                newBlockDic = Me.CreateOptimizationBranchDic
            End If
            Me.ArrangeBlocks(isNewLine, newBlockDic)

            If isNewLine Then
                Dim newBlockCollection As New BlockCollection(Me)

                For Each blockPoint As Point In Keys

                    Dim lineCount As Integer = CInt(ConvertValue.RoundUp(blockPoint.X / ConstructionParam.LineIndoorUnitCount, 0))

                    ' topRow is one more than the rows used by all earlier lines, with a bottom
                    ' row of 3 counted as 2. Its parity decides whether branch items move down
                    ' together with a unit.
                    Dim topRow As Integer = 0
                    For i As Integer = 0 To lineCount - 1
                        If _mRowBottomRow(i) = 3 Then
                            topRow += 2
                        Else
                            topRow += _mRowBottomRow(i)
                        End If
                    Next
                    topRow += 1

                    Dim bObject As BlockObject = Item(blockPoint)
                    ' A line whose bottom row is 3 keeps its blocks unchanged.
                    If _mRowBottomRow.ContainsKey(lineCount) AndAlso _mRowBottomRow(lineCount) = 3 Then
                        newBlockCollection.Add(blockPoint, Item(blockPoint))
                    ElseIf Not bObject.UnitItem Is Nothing AndAlso _
                                bObject.UnitItem.ObjectType <> ObjectTypeKeys.室外機 AndAlso _
                                _mRowBottomRow.ContainsKey(lineCount) AndAlso _
                                blockPoint.Y <> _mRowBottomRow(lineCount) Then
                        ' A unit that is not the outdoor unit and is not already on its line's
                        ' bottom row is split off into a new block at that row. The original block
                        ' keeps only its branch items.
                        Dim bo As New BlockObject
                        bo.UnitItem = bObject.UnitItem
                        bObject.UnitItem = Nothing
                        ' On lines after the first with an odd topRow, the branch items move along
                        ' with the unit, and the original block gets a fresh empty 61-slot array.
                        If lineCount > 1 AndAlso topRow Mod 2 <> 0 Then
                            Array.Copy(bObject.BranchItems, bo.BranchItems, bObject.BranchItems.Length)
                            bObject.BranchItems = New CadUnitLinkTree.CadNode(60) {}
                        End If
                        newBlockCollection.Add(blockPoint, bObject)
                        newBlockCollection.Add(New Point(blockPoint.X, _mRowBottomRow(lineCount)), bo)
                    Else
                        newBlockCollection.Add(blockPoint, Item(blockPoint))
                    End If
                Next

                ' Bottom rows of 3 are now stored as 2, so the row offsets below count them the
                ' same way topRow did.
                For index As Integer = 0 To _mRowBottomRow.Count - 1
                    If _mRowBottomRow(index) = 3 Then
                        _mRowBottomRow(index) = 2
                    End If
                Next
                Dim removeList As New List(Of Point)
                Dim addDic As New Dictionary(Of Point, BlockObject)
                For Each key1 As Point In newBlockCollection.Keys
                    Dim lineCount As Integer = CInt(ConvertValue.RoundUp(key1.X / ConstructionParam.LineIndoorUnitCount, 0))
                    If lineCount > 1 Then
                        Dim down As Integer = 0
                        For Each f As Integer In _mRowBottomRow.Keys
                            If f <> 0 Then
                                If f < lineCount Then
                                    down += _mRowBottomRow(f)
                                Else
                                    Exit For
                                End If
                            End If
                        Next

                        Dim newPoint As Point = New Point(key1.X - (ConstructionParam.LineIndoorUnitCount * (lineCount - 1)), key1.Y + down)
                        addDic.Add(newPoint, newBlockCollection(key1))
                        removeList.Add(key1)

                        ' The new collection's _maxX follows the rightmost column after shifting.
                        If newBlockCollection._maxX < newPoint.X Then
                            newBlockCollection._maxX = newPoint.X
                        End If

                    Else
                        If newBlockCollection._maxX < key1.X Then
                            newBlockCollection._maxX = key1.X
                        End If
                    End If
                Next

                ' Moves are collected first because a dictionary cannot change while its keys are
                ' enumerated. All old keys are removed before any new key is added, so a moved
                ' block cannot collide with another block's old position.
                For Each point1 As Point In removeList
                    newBlockCollection.Remove(point1)
                Next

                For Each animalKey As Point In addDic.Keys
                    newBlockCollection.Add(animalKey, addDic(animalKey))
                Next

                Return newBlockCollection
            Else
                Return Me
            End If

        End Function

#End Region

#Region "private メソッド"

        ''' <summary>
        ''' Builds, for each line, an array of 61 lists indexed by branch level. Each list holds the
        ''' 1-based columns (x + 1) whose block on row 1 has a branch item at that level.
        ''' </summary>
        Private Function CreateOptimizationBranchDic() As Dictionary(Of Integer, List(Of Integer)())
            Dim branchDic As New Dictionary(Of Integer, List(Of Integer)())
            For x As Integer = 0 To _maxX
                Dim lineCount As Integer = CInt(ConvertValue.RoundUp(x / ConstructionParam.LineIndoorUnitCount, 0))
                If ContainsKey(New Point(x, 1)) Then
                    Dim bObject As BlockObject = Item(New Point(x, 1))
                    If lineCount > 0 Then
                        For i As Integer = 0 To bObject.BranchItems.Length - 1
                            If bObject.BranchItems(i) IsNot Nothing Then
                                If branchDic.ContainsKey(lineCount) Then
                                    If branchDic(lineCount)(i) Is Nothing Then
                                        branchDic(lineCount)(i) = New List(Of Integer)
                                    End If
                                    branchDic(lineCount)(i).Add(x + 1)
                                Else
                                    ' Lists are created only when first needed, so levels that are
                                    ' never used stay Nothing.
                                    branchDic.Add(lineCount, New List(Of Integer)(60) {})
                                    branchDic(lineCount)(i) = New List(Of Integer)
                                    branchDic(lineCount)(i).Add(x + 1)
                                End If
                            End If
                        Next
                    End If
                End If
            Next

            ' Leading empty levels are dropped by shifting each line's array left one slot at a
            ' time until slot 0 holds a list. For example, levels 2 and 4 in use end up at 0 and
            ' 2. index stays 0, so the loop repeats the shift at most Length times.
            For Each lineKey As Integer In branchDic.Keys
                If lineKey > 0 Then
                    Dim index As Integer = 0
                    For j As Integer = 0 To branchDic(lineKey).Length - 1
                        If branchDic(lineKey)(index) IsNot Nothing Then
                            Exit For
                        End If
                        If index = 0 Then
                            Array.Copy(branchDic(lineKey), 1, branchDic(lineKey), 0, branchDic(lineKey).Length - 1)
                        End If
                    Next
                End If
            Next

            Return branchDic
        End Function

#End Region

    End Class

#End Region

End Class
