''' <summary>
''' Indexes items by 2-D bounding boxes in an R-tree so that Query can return the items whose boxes
''' touch a search box. Inner nodes hold a Nothing Item and up to 16 child nodes, while leaf entries
''' hold an item and no children. Every node's Mbr covers all the boxes below it. Add descends to
''' the child whose box grows least, then splits any node that reaches 17 children into groups of 9
''' and 8, passing the new sibling to the parent and growing a new root when the root splits. Query
''' visits only the nodes whose boxes touch the search box.
''' </summary>
Friend Class RTree(Of TItem As Class)
    Private _rootNode As RTreeNode(Of TItem) = Nothing

    Public Sub New()
    End Sub
    Public Sub Clear()
        _rootNode = Nothing
    End Sub
    Friend ReadOnly Property LimitChildNodeCount As Integer
        Get
            Return RTreeNode(Of TItem)._limitChildNodeCount
        End Get
    End Property
    Friend ReadOnly Property RootNode As RTreeNode(Of TItem)
        Get
            Return _rootNode
        End Get
    End Property
    Public Sub Add(itemMbr As RTreeBounds, item As TItem)
        If _rootNode Is Nothing Then
            ' The first item gives a root with one leaf entry. Each node gets its own copy of the
            ' box because RTreeBounds is a structure.
            _rootNode = New RTreeNode(Of TItem)(itemMbr, Nothing)
            _rootNode.Nodes.Add(New RTreeNode(Of TItem)(itemMbr, item))
        Else
            Add(_rootNode, itemMbr, item)
            If _rootNode.IsOver Then
                ' The new root takes the old root's box before SplitNode shrinks it, so the new
                ' root still covers both halves.
                Dim newRoot As New RTreeNode(Of TItem)(_rootNode.Mbr, Nothing)
                Dim deviedNode As RTreeNode(Of TItem) = _rootNode.SplitNode
                newRoot.Nodes.Add(_rootNode)
                newRoot.Nodes.Add(deviedNode)
                _rootNode = newRoot
            End If
        End If
    End Sub
    Private Sub Add(parentNode As RTreeNode(Of TItem), itemMbr As RTreeBounds, item As TItem)
        ' The kind of the first child tells the level: an inner child means descend, and an item
        ' child means this node holds leaf entries. An item of Nothing would be read as an inner
        ' node, so items must not be Nothing.
        If parentNode.Nodes(0).Item Is Nothing Then
            Dim fitNode As RTreeNode(Of TItem) = Nothing
            Dim fitAreaOfComp As Double = Double.MaxValue
            For Each node As RTreeNode(Of TItem) In parentNode.Nodes
                ' The cost is the union's area minus the item's own area. For example, a 2x2 child
                ' at (0,0) and a 1x1 item at (2,2) give a 3x3 union, so the cost is 9-1=8. Ties go
                ' to the child with the smaller box.
                Dim areaOfComp As Double = node.ToMbr(itemMbr).AreaOfComp - itemMbr.AreaOfComp
                If fitNode Is Nothing OrElse areaOfComp < fitAreaOfComp OrElse areaOfComp = fitAreaOfComp AndAlso node.Mbr.AreaOfComp < fitNode.Mbr.AreaOfComp Then
                    fitNode = node
                    fitAreaOfComp = areaOfComp
                End If
            Next
            Add(fitNode, itemMbr, item)
            ' The box is grown after the descent. A child that split adds its sibling here, and
            ' this node's own overflow is handled by its caller, or by the public Add at the root.
            parentNode.OrMbr(itemMbr)
            If fitNode.IsOver Then
                parentNode.Nodes.Add(fitNode.SplitNode)
            End If
        Else
            parentNode.Nodes.Add(New RTreeNode(Of TItem)(itemMbr, item))
            parentNode.OrMbr(itemMbr)
        End If
    End Sub
    Public Function Query(rect As RTreeBounds) As List(Of TItem)
        Dim queryItems As New List(Of TItem)
        If _rootNode IsNot Nothing Then Query(_rootNode, rect, queryItems)
        Return queryItems
    End Function
    Private Sub Query(node As RTreeNode(Of TItem), rect As RTreeBounds, queryItems As List(Of TItem))
        ' Bounds are closed, so boxes that share only an edge or a corner still match. A node
        ' without children is a leaf entry and adds its item.
        If node.Mbr.IsContact(rect) Then
            If node.Nodes.Count <> 0 Then
                For ix As Integer = 0 To node.Nodes.Count - 1 Step 1
                    Query(node.Nodes(ix), rect, queryItems)
                Next
            Else
                queryItems.Add(node.Item)
            End If
        End If
    End Sub
End Class
Friend Class RTreeNode(Of TItem As Class)
    Public Const _limitChildNodeCount As Integer = 16
    Public Mbr As RTreeBounds = Nothing
    Public ReadOnly Nodes As New List(Of RTreeNode(Of TItem))
    Public ReadOnly Item As TItem = Nothing
    '-------------------------------------------------
    Public Sub New(mbr As RTreeBounds, item As TItem)
        Me.Mbr = mbr
        Me.Item = item
    End Sub
    Public Function IsOver() As Boolean
        ' Over means 17 or more children. Add checks this after each insert, so a node reaching
        ' SplitNode has exactly 17.
        If Nodes.Count <= _limitChildNodeCount Then Return False Else Return True
    End Function
    Public Function SplitNode() As RTreeNode(Of TItem)
        Dim childNodeList As New List(Of RTreeNode(Of TItem))(Nodes)
        Dim seed1Node As RTreeNode(Of TItem) = Nothing
        Dim seed2Node As RTreeNode(Of TItem) = Nothing
        Dim maxAreaOfComp As Double = Double.MinValue
        ' Picks as seeds the pair that wastes the most area when joined. For example, 2x2 boxes at
        ' (0,0) and (10,10) give a 12x12 union, so the waste is 144-4-4=136.
        For ix1 As Integer = 0 To childNodeList.Count - 2 Step 1
            For ix2 As Integer = ix1 + 1 To childNodeList.Count - 1 Step 1
                Dim areaOfComp As Double = childNodeList(ix1).ToMbr(childNodeList(ix2).Mbr).AreaOfComp - childNodeList(ix1).Mbr.AreaOfComp - childNodeList(ix2).Mbr.AreaOfComp
                If seed1Node Is Nothing OrElse areaOfComp > maxAreaOfComp Then
                    seed1Node = childNodeList(ix1)
                    seed2Node = childNodeList(ix2)
                    maxAreaOfComp = areaOfComp
                End If
            Next
        Next
        ' This node keeps seed1 and the returned node starts with seed2. Assigning Mbr copies the
        ' structure, so growing it later leaves the seed's own box unchanged.
        Mbr = seed1Node.Mbr
        Nodes.Clear()
        Nodes.Add(seed1Node)
        Dim newParentNode As New RTreeNode(Of TItem)(seed2Node.Mbr, Nothing)
        newParentNode.Nodes.Add(seed2Node)
        childNodeList.Remove(seed1Node)
        childNodeList.Remove(seed2Node)
        Do
            Dim fitAreaOfComp1 As Double = Double.MaxValue
            Dim fitNode1 As RTreeNode(Of TItem) = Nothing
            Dim fitAreaOfComp2 As Double = Double.MaxValue
            Dim fitNode2 As RTreeNode(Of TItem) = Nothing
            For Each node As RTreeNode(Of TItem) In childNodeList
                ' Each pass finds, for each group, the remaining child that enlarges it least.
                ' That child then goes to the cheaper group, and ties go to this node.
                Dim areaOfComp1 As Double = ToMbr(node.Mbr).AreaOfComp - Mbr.AreaOfComp - node.Mbr.AreaOfComp
                If fitNode1 Is Nothing OrElse areaOfComp1 < fitAreaOfComp1 Then
                    fitNode1 = node
                    fitAreaOfComp1 = areaOfComp1
                End If
                '-----
                Dim areaOfComp2 As Double = newParentNode.ToMbr(node.Mbr).AreaOfComp - newParentNode.Mbr.AreaOfComp - node.Mbr.AreaOfComp
                If fitNode2 Is Nothing OrElse areaOfComp2 < fitAreaOfComp2 Then
                    fitNode2 = node
                    fitAreaOfComp2 = areaOfComp2
                End If
            Next
            If fitAreaOfComp1 <= fitAreaOfComp2 Then
                Nodes.Add(fitNode1)
                OrMbr(fitNode1.Mbr)
                childNodeList.Remove(fitNode1)
                ' Once a group has 16\2+1 = 9 children, the rest go to the other group. With 17
                ' children this ends at 9 and 8 before the list runs out.
                If Nodes.Count >= _limitChildNodeCount \ 2 + 1 Then
                    For Each node As RTreeNode(Of TItem) In childNodeList
                        newParentNode.Nodes.Add(node)
                        newParentNode.OrMbr(node.Mbr)
                    Next
                    Exit Do
                End If
            Else
                newParentNode.Nodes.Add(fitNode2)
                newParentNode.OrMbr(fitNode2.Mbr)
                childNodeList.Remove(fitNode2)
                If newParentNode.Nodes.Count >= _limitChildNodeCount \ 2 + 1 Then
                    For Each node As RTreeNode(Of TItem) In childNodeList
                        Nodes.Add(node)
                        OrMbr(node.Mbr)
                    Next
                    Exit Do
                End If
            End If
        Loop
        Return newParentNode
    End Function
    Public Sub OrMbr(otherMbr As RTreeBounds)
        ' Mbr is a field of structure type, so Or changes this node's box in place.
        Mbr.Or(otherMbr)
    End Sub
    Public Function ToMbr(otherMbr As RTreeBounds) As RTreeBounds
        ' Works on a copy, returning the union without changing this node.
        Dim newMbr As New RTreeBounds(Mbr)
        newMbr.Or(otherMbr)
        Return newMbr
    End Function
    '---------------------------------------------------
    Public Overrides Function ToString() As String
        Return Mbr.ToString() & ": " & If(Item Is Nothing, "MbrValue=" & Mbr.AreaOfComp.ToString(), "[" & Item.ToString() & "]")
    End Function
End Class
Friend Structure RTreeBounds
    Public MinX As Double
    Public MinY As Double
    Public MaxX As Double
    Public MaxY As Double
    Public AreaOfComp As Double
    Public Sub New(x1 As Double, y1 As Double, x2 As Double, y2 As Double)
        ' The corners may come in either order; each axis is sorted into Min and Max.
        If x1 <= x2 Then
            MinX = x1
            MaxX = x2
        Else
            MinX = x2
            MaxX = x1
        End If
        If y1 <= y2 Then
            MinY = y1
            MaxY = y2
        Else
            MinY = y2
            MaxY = y1
        End If
        Refresh()
    End Sub
    Public Sub New(bounds As RTreeBounds)
        MinX = bounds.MinX
        MinY = bounds.MinY
        MaxX = bounds.MaxX
        MaxY = bounds.MaxY
        ' The area is copied rather than recomputed.
        AreaOfComp = bounds.AreaOfComp
    End Sub
    Public Sub [Or](otherBounds As RTreeBounds)
        If otherBounds.MinX < MinX Then MinX = otherBounds.MinX
        If otherBounds.MinY < MinY Then MinY = otherBounds.MinY
        If otherBounds.MaxX > MaxX Then MaxX = otherBounds.MaxX
        If otherBounds.MaxY > MaxY Then MaxY = otherBounds.MaxY
        Refresh()
    End Sub
    Public Function IsContact(bounds As RTreeBounds) As Boolean
        Dim rtnBool As Boolean = False
        If bounds.MinX <= MaxX AndAlso bounds.MinY <= MaxY AndAlso bounds.MaxX >= MinX AndAlso bounds.MaxY >= MinY Then rtnBool = True
        Return rtnBool
    End Function
    Private Sub Refresh()
        Dim wid As Double = MaxX - MinX
        Dim hei As Double = MaxY - MinY
        ' Each side counts as at least 1, so points and thin lines still get a positive area. For
        ' example, a 0.5 by 3 box gives 1*3 = 3.
        AreaOfComp = (If(wid < 1, 1, wid)) * (If(hei < 1, 1, hei))
    End Sub
    Public Overrides Function ToString() As String
        Return "(" & MinX.ToString() & ", " & MinY.ToString() & ")-(" & MaxX.ToString() & ", " & MaxY.ToString() & ")"
    End Function
End Structure
