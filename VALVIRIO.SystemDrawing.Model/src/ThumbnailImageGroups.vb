' Keeps groups of thumbnail images laid out left to right on a drawing page, each group keyed by
' an integer and tied to the tubing system whose page holds the shapes. A drag is handled in two
' steps: CheckMoveOrLink turns a drop point into a DragState, either a link into another group or
' a move between neighbours, and MoveThumbnailImage applies it through LinkThumb or MoveThumb,
' drops empty groups and calls refresh to lay every group out again from x = 300. Groups also hold
' weak references to controller images, which LinkThumb and groupMove hand over when a lone
' thumbnail leaves its group. DrawLines redraws the connecting wires of every multi-item group and
' then removes parentless controllers that share an X with any non-first thumbnail.
Imports Belnedex.DrawingObjects

<Serializable()>
Public Class ThumbnailImageGroups
    Inherits SpgDocumentCountKeyCollectionBase(Of ThumbnailImageGroups, ThumbnailImageGroup)

    ''' <summary>
    ''' Excluded from serialization, so a deserialized instance has this as Nothing, and Clear,
    ''' DrawLines and drawLine all dereference it.
    ''' </summary>
    <NonSerialized>
    Private _ts As TubingSystem = Nothing

    Public Sub New(document As Document, ts As TubingSystem)
        MyBase.New(document)
        _ts = ts
    End Sub

    Public ReadOnly Property TubingSystem As TubingSystem
        Get
            Return _ts
        End Get
    End Property

    ''' <summary>
    ''' Builds each new group with a back reference to this collection and its integer key.
    ''' </summary>
    Protected Overrides Function CreateItem(key As Integer) As Object
        Return New ThumbnailImageGroup(Me, key)
    End Function

    ''' <summary>
    ''' A new list is built on every read, in ascending MinX order. A group whose MinX matches an
    ''' earlier group's is left out, so two groups both at MinX 900 yield a single entry, and the
    ''' list can be shorter than the collection.
    ''' </summary>
    Public ReadOnly Property SortXList As SortedList(Of Double, ThumbnailImageGroup)
        Get
            Dim ret As New SortedList(Of Double, ThumbnailImageGroup)
            For Each group In items
                If Not ret.ContainsKey(group.MinX) Then
                    ret.Add(group.MinX, group)
                End If
            Next
            Return ret
        End Get
    End Property

    Public Overrides Sub Clear()
        ' Shapes are taken off the page only when a page and its shape collection exist; the
        ' groups themselves are cleared either way.
        If _ts.SdoPage IsNot Nothing AndAlso _ts.SdoPage.Shapes IsNot Nothing Then
            For Each group In items
                ' Copied to a list first because group.Items is changed inside the loop.
                Dim thumbs As List(Of ThumbnailImage) = group.Items.ToList
                For idx As Integer = 0 To thumbs.Count - 1
                    _ts.SdoPage.Shapes.Remove(thumbs(idx).tagetObject, True)
                    group.Items.Remove(thumbs(idx))
                Next
            Next
        End If
        items.Clear()
        MyBase.Clear()
    End Sub

    ''' <summary>
    ''' A shape already represented, matched through its Tag against SystemKey, is ignored;
    ''' otherwise it becomes the only member of a new group. No layout pass runs here.
    ''' </summary>
    Public Sub AddGroup(ByRef shape As SdoImageShape)
        If FindThumbnailImage(shape) Is Nothing Then
            Dim group As ThumbnailImageGroup = Add()
            Dim th As New ThumbnailImage(shape)
            group.Add(th)
        End If
    End Sub
    ''' <summary>
    ''' After removal, any emptied group is dropped before refresh, because refresh takes the Max of
    ''' each group's items.
    ''' </summary>
    Public Sub RemoveThumbnail(ByRef shape As SdoImageShape)
        Dim th As ThumbnailImage = FindThumbnailImage(shape)
        If th IsNot Nothing AndAlso th.group IsNot Nothing Then
            th.group.Remove(th)
            removeEmptyGroups()
            refresh()
        End If
    End Sub

    ''' <summary>
    ''' Same-group calls return at once. Otherwise the order is move, prune empty groups, then
    ''' re-lay out.
    ''' </summary>
    Public Sub SetGroup(srcThumbnail As ThumbnailImage, ByRef toGroup As ThumbnailImageGroup)
        If srcThumbnail.group Is toGroup Then
            Return
        End If
        groupMove(srcThumbnail, toGroup)
        removeEmptyGroups()
        refresh(True)
    End Sub

    ''' <summary>
    ''' A thumbnail that is already alone stays where it is; only one sharing a group is split into
    ''' a fresh group.
    ''' </summary>
    Public Sub GroupReset(target As ThumbnailImage, controllerImages As CentralControllerImages)
        If target.group.Items.Count > 1 Then
            target.group.Remove(target)
            Dim group As ThumbnailImageGroup = Add()
            group.Add(target)
            refresh()
        End If
    End Sub

    ''' <summary>
    ''' Returns how far the target's group MinX shifted, computed as the new value minus the old
    ''' one. With 900 before and 1500 after, ret = 900 - 1500 = -600, and the sign flip gives 600.
    ''' Returns 0 when the shape has no thumbnail. isMerged becomes True for a link and False for a
    ''' move, and is left as it was when neither flag is set.
    ''' </summary>
    Public Function MoveThumbnailImage(shape As SdoImageShape, ByRef isMerged As Boolean, controllerImages As CentralControllerImages, dragState As DragState) As Double
        Dim ret As Double = 0

        Dim target As ThumbnailImage = FindThumbnailImage(shape)
        If target Is Nothing OrElse target.group Is Nothing Then
            Return ret
        End If
        ret = target.group.MinX
        Dim srcX As Double = target.group.MinX

        If dragState.isLink Then
            LinkThumb(target, dragState.LeftThum)
            isMerged = True
            removeEmptyGroups()
        ElseIf dragState.isMove Then
            MoveThumb(target, dragState.LeftThum, dragState.RightTum)
            isMerged = False
        End If
        ' Runs even when the state has neither flag, so the layout is normalised on every call.
        refresh()

        Dim descX As Double = target.group.MinX
        ret -= descX
        ret *= -1
        Return ret

    End Function

    ''' <summary>
    ''' Moves target into leftThum's group directly after leftThum and pushes the later items of
    ''' that group to the right.
    ''' </summary>
    Private Sub LinkThumb(target As ThumbnailImage, leftThum As ThumbnailImage)
        Dim grpBfr As ThumbnailImageGroup = target.group
        Dim grpAfr As ThumbnailImageGroup = leftThum.group

        ' Controllers are handed over only when target is alone in its group and the destination
        ' has none. Every controller image in the owning collection that carries the old group key
        ' is relabelled to the new key.
        If grpBfr.Items.Count = 1 Then
            'targetがグループに単独で存在している場合
            If grpBfr.Controllers.Any AndAlso Not grpAfr.Controllers.Any Then
                'targetのコントローラがあれば、コントローラを移し替える.
                For Each controllerRef In grpBfr.Controllers
                    Dim controller As CentralControllerImage = Nothing
                    If controllerRef.TryGetTarget(controller) Then
                        For Each item As CentralControllerImage In controller.OwnerCollection.Where(Function(c) c.GroupKey = grpBfr.Key)
                            item.GroupKey = grpAfr.Key
                        Next

                        grpAfr.Controllers.Add(New WeakReference(Of CentralControllerImage)(controller))
                    End If
                Next
                ' Emptied so the group, which the caller then prunes, keeps no controller
                ' references.
                grpBfr.Controllers.Clear()
            End If
        End If

        grpBfr.Remove(target)

        Dim idx As Integer = grpAfr.Items.IndexOf(leftThum)
        Dim newX As Double = leftThum.X
        ' Collected before target is added, so target is never pushed along. X values in the group
        ' must be distinct, because SortedList.Add throws on a repeated key.
        Dim sl As New SortedList(Of Double, ThumbnailImage)
        For Each item As ThumbnailImage In grpAfr.Items
            If item.X > newX Then
                sl.Add(item.X, item)
            End If
        Next

        ' Target lands 600 right of leftThum, and each item that was to its right follows in
        ' further 600 steps. With leftThum at 1000 and two such items, the positions are 1600,
        ' 2200 and 2800.
        Dim padding As Double = 600
        newX += padding

        grpAfr.Add(target)
        target.tagetObject.Pin = New SdoPoint(newX, target.tagetObject.Pin.Y)

        Dim dx As Integer = 1
        For Each item As ThumbnailImage In sl.Values
            Dim nextX As Double = newX + padding * dx
            item.tagetObject.Pin = New SdoPoint(nextX, item.tagetObject.Pin.Y)
            dx += 1
        Next
    End Sub

    ''' <summary>
    ''' Chooses a case by which neighbours are present; with both neighbours Nothing, nothing is
    ''' changed.
    ''' </summary>
    Private Sub MoveThumb(target As ThumbnailImage, leftThum As ThumbnailImage, rightThum As ThumbnailImage)
        Dim padding As Double = 600
        Dim srcGroup As ThumbnailImageGroup = target.group
        Dim leftThumGroup As ThumbnailImageGroup = If(leftThum Is Nothing, Nothing, leftThum.group)
        Dim rightThumGroup As ThumbnailImageGroup = If(rightThum Is Nothing, Nothing, rightThum.group)

        Select Case True
            Case leftThum IsNot Nothing AndAlso rightThum IsNot Nothing
                ' Within one group, target goes 600 past leftThum, and items at or beyond
                ' rightThum's X follow in 600 steps. With leftThum at 1000, target gets 1600 and
                ' the next item 2200.
                If srcGroup Is leftThumGroup Then
                    '自分と左隣が同じグループの場合、左隣と右隣を並べる
                    Dim rightThum_sl As New SortedList(Of Double, ThumbnailImage)
                    For Each item As ThumbnailImage In leftThumGroup.Items
                        If (item.X >= rightThum.X) Then
                            rightThum_sl.Add(item.X, item)
                        End If
                    Next

                    Dim newX As Double = leftThum.X + padding
                    target.tagetObject.Pin = New SdoPoint(newX, target.Y)
                    target.tagetObject.Refresh()
                    target.X = newX

                    Dim dx As Integer = 1
                    For Each item As ThumbnailImage In rightThum_sl.Values
                        If item Is target Then
                            Continue For
                        End If
                        Dim nextX As Double = newX + padding * dx
                        item.tagetObject.Pin = New SdoPoint(nextX, item.Y)
                        item.X = nextX
                        dx += 1
                    Next
                Else
                    '自分の右隣と、自分の左隣を並べる
                    Dim newX As Double = leftThum.X + padding
                    ' Across groups, every other group whose MinX is at or beyond leftThum.X + 600
                    ' is restarted at successive 600 steps past that point. With leftThum at 1000,
                    ' groups at 1700 and 2500 go to 2200 and 2800 and the source group takes 1600.
                    ' refresh in the caller later packs these values.
                    Dim idx1 As Integer = 1
                    For Each group In SortXList.Values
                        If group Is srcGroup OrElse group.MinX < newX Then
                            Continue For
                        End If
                        group.setMinX(newX + padding * idx1)
                        idx1 += 1
                    Next
                    srcGroup.setMinX(newX)
                    Return
                End If

            ' Only a right neighbour means a drop at the front: target takes rightThum's X.
            Case leftThum Is Nothing AndAlso rightThum IsNot Nothing
                Dim srcX As Double = target.X
                Dim newX As Double = rightThum.X
                If target.group Is rightThum.group Then
                    Dim leftThum_sl As New SortedList(Of Double, ThumbnailImage)
                    For Each item As ThumbnailImage In target.group.Items
                        ' Items that sat left of target's previous position (BeforeX) are
                        ' collected, then placed after target in 600 steps.
                        If item IsNot target AndAlso item.X < target.BeforeX Then
                            leftThum_sl.Add(item.X, item)
                        End If
                    Next

                    target.tagetObject.Pin = New SdoPoint(newX, target.Y)
                    target.tagetObject.Refresh()
                    target.X = newX

                    Dim dx As Integer = 1
                    For Each item As ThumbnailImage In leftThum_sl.Values
                        If item Is target Then
                            Continue For
                        End If
                        Dim nextX As Double = newX + padding * dx
                        item.tagetObject.Pin = New SdoPoint(nextX, item.Y)
                        item.X = nextX
                        dx += 1
                    Next
                Else
                    ' Every other group is restarted past rightThum's X, whatever its position, so
                    ' the source group ends up first.
                    Dim idx2 As Integer = 1
                    For Each group In SortXList.Values
                        If group Is srcGroup Then
                            Continue For
                        End If
                        group.setMinX(newX + padding * idx2)
                        idx2 += 1
                    Next
                    srcGroup.setMinX(newX)
                    Return
                End If

            ' Only a left neighbour means a drop at the end: target takes leftThum's X.
            Case leftThum IsNot Nothing AndAlso rightThum Is Nothing
                Dim newX As Double = leftThum.X
                If target.group Is leftThum.group Then
                    Dim rightThum_sl As New SortedList(Of Double, ThumbnailImage)
                    For Each item As ThumbnailImage In target.group.Items
                        ' Items that were right of target's old position are placed leftward from
                        ' newX.
                        If item IsNot target AndAlso item.X > target.BeforeX Then
                            rightThum_sl.Add(item.X, item)
                        End If
                    Next

                    target.tagetObject.Pin = New SdoPoint(newX, target.Y)
                    target.tagetObject.Refresh()
                    target.X = newX

                    Dim dx As Integer = 1
                    ' Reversed so the largest X lands nearest target. With newX 3000 and items at
                    ' 2000 and 2500, 2500 moves to 2400 and 2000 moves to 1800.
                    For Each item As ThumbnailImage In rightThum_sl.Values.Reverse
                        If item Is target Then
                            Continue For
                        End If
                        Dim nextX As Double = newX - padding * dx
                        item.tagetObject.Pin = New SdoPoint(nextX, item.Y)
                        item.X = nextX
                        dx += 1
                    Next
                Else
                    ' Groups at or after the source's old MinX are pulled 600 left to close the
                    ' gap; the source group is then placed at leftThum's X.
                    For Each group In Me
                        If group IsNot srcGroup AndAlso group.MinX >= srcGroup.MinX Then
                            group.setMinX(group.MinX - padding)
                        End If
                    Next
                    srcGroup.setMinX(newX)
                End If
        End Select

    End Sub

    ''' <summary>
    ''' Returns the first group, in collection order, whose isHit accepts the point, or Nothing.
    ''' </summary>
    Public Function GetGroup(targetPos As SdoPoint) As ThumbnailImageGroup
        For Each group In items
            If group.isHit(targetPos) Then
                Return group
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Linear search over all groups for the first thumbnail whose SystemKey equals the shape's Tag
    ''' as a string.
    ''' </summary>
    Public Function FindThumbnailImage(shape As Belnedex.DrawingObjects.SdoImageShape) As ThumbnailImage
        Dim key As String = Convert.ToString(shape.Tag)
        For Each group In items
            For Each item As ThumbnailImage In group.Items
                If item.SystemKey = key Then
                    Return item
                End If
            Next
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Rebuilds each group's controller list so that it holds at most one entry: the
    ''' SearchParentMost result for the group key.
    ''' </summary>
    Public Sub ReplacGroupControllers()
        Dim cc As CentralControl = CentralControl.GetInstance(Me.TubingSystem)
        For Each group In Me
            group.Controllers.Clear()
            Dim _ret As CentralControllerImage = cc.ControllerImages.SearchParentMost(group.Key)
            If _ret IsNot Nothing Then
                group.Controllers.Add(New WeakReference(Of CentralControllerImage)(_ret))
            End If
        Next
    End Sub

    ''' <summary>
    ''' Groups with one item get no lines. X positions of non-first items are gathered for the
    ''' controller cleanup after drawing.
    ''' </summary>
    Public Sub DrawLines()
        _ts.SdoPage.Shapes.RemoveAll(260)
        Dim xList As New List(Of Double)

        For Each group In Me
            If group.Items.Count <= 1 Then
                Continue For
            End If

            ' Lines follow X order, not insertion order.
            Dim sortedThum As List(Of ThumbnailImage) = group.Items.OrderBy(Function(ByVal item As ThumbnailImage) item.X).ToList
            For idx As Integer = 0 To sortedThum.Count - 1
                Dim image As ThumbnailImage = sortedThum(idx)
                ' Each connector starts 275 below the thumbnail's Y, at its X.
                Dim pt As New SdoPoint(image.X, (image.Y + 260 + 15))
                Dim nextPt As New SdoPoint

                If idx > 0 Then
                    xList.Add(image.X)
                End If

                If idx < group.Items.Count - 1 Then
                    ' For the first item only, when the group's first controller is still alive
                    ' and is either not a net relay interface or is one that has parent keys, the
                    ' start point moves left by half the controller image width plus 30. A width
                    ' of 200 gives a shift of 130.
                    If idx = 0 Then
                        '横線開始が電源制御の場合、
                        ' ウンカーとして認識されているケースあり。
                        Dim af As Boolean = False
                        Dim cc As CentralControllerImage = Nothing
                        If image.group.Controllers.Any AndAlso
                                    image.group.Controllers(0).TryGetTarget(cc) Then

                            If cc.IsNetRelayInterface Then
                                If cc.ParentKeys.Any Then
                                    af = True
                                End If
                            Else
                                af = True
                            End If
                        End If

                        If af AndAlso cc IsNot Nothing Then
                            pt.X -= (cc.ImageShape.Width / 2 + 30)
                        End If
                    End If

                    ' Every item except the last draws a diagonal leg offset by 50 in X and Y, for
                    ' example (1000, 1275) to (1050, 1325), and then extends the end 300 further
                    ' right.
                    nextPt.X = pt.X + 50
                    nextPt.Y = pt.Y + 50
                    drawLine(pt, nextPt)
                    pt = nextPt

                    nextPt.X += 300
                    drawLine(pt, nextPt)
                End If

                ' Every item except the first draws the mirrored leg going left from its own
                ' point.
                If idx > 0 Then
                    pt = New SdoPoint(image.X, (image.Y + 260 + 15))
                    nextPt.X = pt.X - 50
                    nextPt.Y = pt.Y + 50
                    drawLine(pt, nextPt)
                    pt = nextPt

                    nextPt.X -= 300
                    drawLine(pt, nextPt)
                End If

            Next

        Next

        ' Parentless controller images whose pin X matches a gathered X are removed. They are
        ' collected first so that the collection is not changed while it is being enumerated.
        If xList.Any Then
            Dim cc As CentralControl = CentralControl.GetInstance(TubingSystem)
            Dim removeList As New List(Of CentralControllerImage)
            For Each item As CentralControllerImage In cc.ControllerImages
                If item.ParentKeys.Any Then
                    Continue For
                End If

                For Each x In xList
                    Dim pt As SdoPoint = item.ImageShape.Pin
                    If pt.IdenticalX(x) Then
                        removeList.Add(item)
                    End If
                Next
            Next

            For Each removeCC In removeList
                cc.ControllerImages.RemoveController(removeCC.Key, True, True)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Distinct keys in first-seen order; the Contains check is linear, so cost grows with the
    ''' square of the thumbnail count.
    ''' </summary>
    Public Function GetSystemKeys() As List(Of String)

        Dim retList As New List(Of String)
        For Each group In items
            For Each img In group.Items
                If retList.Contains(img.SystemKey) Then
                    Continue For
                End If

                retList.Add(img.SystemKey)
            Next
        Next
        Return retList

    End Function

    ''' <summary>
    ''' Returns {smallest left edge, largest right edge} over all thumbnails. With no thumbnails it
    ''' stays {Double.MaxValue, 0}, and since the max starts at 0, right edges below 0 report 0.
    ''' </summary>
    Public Function GetGetMinMaxX() As Double()
        Dim ret As Double() = {Double.MaxValue, 0}
        For Each group In Me
            For Each img In group.Items
                ret(0) = Math.Min(ret(0), img.tagetObject.RectRegion.X1)
                ret(1) = Math.Max(ret(1), img.tagetObject.RectRegion.X2)
            Next
        Next
        Return ret
    End Function

    ''' <summary>
    ''' Returns {leftmost, rightmost} thumbnails by pin X. Ties keep the first one seen, and both
    ''' are Nothing when there are no thumbnails.
    ''' </summary>
    Public Function GetGetMinMaxXThumb() As ThumbnailImage()
        Dim ret As ThumbnailImage() = {Nothing, Nothing}
        For Each group In Me
            For Each img In group.Items
                If ret(0) Is Nothing OrElse img.tagetObject.Pin.X < ret(0).tagetObject.Pin.X Then
                    ret(0) = img
                End If
                If ret(1) Is Nothing OrElse img.tagetObject.Pin.X > ret(1).tagetObject.Pin.X Then
                    ret(1) = img
                End If
            Next
        Next
        Return ret
    End Function

    ''' <summary>
    ''' Maps a drop point for thum to a DragState. An empty state means nothing should happen.
    ''' </summary>
    Public Function CheckMoveOrLink(thum As ThumbnailImage, pt As SdoPoint) As DragState
        Dim drgState As New DragState
        Dim minMaxXPair As Double() = Me.GetGetMinMaxX
        Dim minMaxXThumPair As ThumbnailImage() = Me.GetGetMinMaxXThumb

        Dim hitTarget As ThumbnailImage = Nothing
        Dim hitGroup As ThumbnailImageGroup = Nothing
        ' Finds the first group whose X range contains pt.X and the first thumbnail whose extent
        ' does, and stops once both are found.
        For Each group In items
            If hitGroup Is Nothing Then
                Dim minmaxPair As Double() = group.GetMinMaxX
                If pt.X >= minmaxPair(0) AndAlso pt.X <= minmaxPair(1) Then
                    hitGroup = group
                End If
            End If
            For Each item As ThumbnailImage In group.Items
                If hitTarget Is Nothing AndAlso item.ContaintsX(pt.X) Then
                    hitTarget = item
                    Exit For
                End If
            Next
            If hitGroup IsNot Nothing AndAlso hitTarget IsNot Nothing Then
                Exit For
            End If
        Next
        If hitTarget Is Nothing Then
            '重なる画像がない場合
            Dim minX As Double = pt.X - 100
            Dim maxX As Double = pt.X + 100
            If hitGroup Is Nothing Then
                'どのグループもヒットしない場合(グループ間に割り込む）
                For Each group In Me
                    For Each other In group.Items
                        If other.ContaintsX(minX) AndAlso other IsNot thum Then
                            drgState.LeftThum = other
                            drgState.isMove = True
                        End If
                        If other.ContaintsX(maxX) AndAlso other IsNot thum Then
                            drgState.RightTum = other
                            drgState.isMove = True
                        End If
                    Next
                    If drgState.LeftThum IsNot Nothing AndAlso drgState.RightTum IsNot Nothing Then
                        Exit For
                    End If
                Next

                ' A neighbour from thum's own group cancels everything, leaving an empty state.
                If (drgState.LeftThum IsNot Nothing AndAlso drgState.LeftThum.group Is thum.group) OrElse
                        (drgState.RightTum IsNot Nothing AndAlso drgState.RightTum.group Is thum.group) Then
                    drgState = New DragState
                End If
            Else
                '同じグループ内の場合
                Dim hitThums As IEnumerable(Of ThumbnailImage) = hitGroup.Items.Where(Function(item) item.ContaintsX(minX))
                ' A left neighbour counts only when exactly one item covers the left probe and
                ' that item is not thum.
                If hitThums.Any AndAlso hitThums.Count = 1 AndAlso
                        Not hitThums.FirstOrDefault Is thum Then
                    drgState.LeftThum = hitThums.FirstOrDefault
                End If
                If hitGroup Is thum.group Then
                    hitThums = hitGroup.Items.Where(Function(item) item.ContaintsX(maxX))
                    If hitThums.Any AndAlso hitThums.Count = 1 AndAlso
                            Not hitThums.FirstOrDefault Is thum Then
                        drgState.RightTum = hitThums.FirstOrDefault
                    End If

                    drgState.isMove = True

                    ' Refuses a move that would put a thumbnail with a non-numeric SystemKey
                    ' directly before one whose key is numeric.
                    If Not IsNumeric(thum.SystemKey) AndAlso
                            drgState.RightTum IsNot Nothing AndAlso
                            IsNumeric(drgState.RightTum.SystemKey) Then
                        drgState.isMove = False
                        drgState.LeftThum = Nothing
                        drgState.RightTum = Nothing
                    End If
                Else
                    '別グループの場合はここから先に処理を持ち越す
                    drgState.isLink = True
                End If
            End If
        Else
            '重なっている場合
            If Not hitGroup Is thum.group Then
                '別のグループ
                drgState.isLink = True
                ' LinkThumb places thum right after this hit thumbnail.
                drgState.LeftThum = hitTarget
            Else
                '同じグループ内
                Dim srcIndex As Integer = hitGroup.GetIndexOfX(thum)
                Dim dstIndex As Integer = hitGroup.GetIndexOfX(hitTarget)
                Dim done As Boolean = False
                If IsNumeric(thum.SystemKey) Then
                    If dstIndex = 0 Then
                        '先頭なら
                        drgState.isMove = True
                        drgState.RightTum = hitTarget
                        done = True
                    End If
                    If Not done Then
                        If hitTarget Is hitGroup.Items.Last Then
                            drgState.isMove = True
                            drgState.LeftThum = hitTarget
                        ElseIf srcIndex - dstIndex <> 1 Then
                            drgState.isMove = True
                            drgState.LeftThum = hitTarget
                            If dstIndex < hitGroup.Items.Count - 1 Then
                                drgState.RightTum = hitGroup.GetThumbOfXsort(dstIndex + 1)
                            End If
                        End If
                    End If
                Else
                    ' With a non-numeric key, thum goes in front only when the first item is also
                    ' non-numeric, and between two items only when the next one is non-numeric.
                    If dstIndex = 0 AndAlso Not IsNumeric(hitTarget.SystemKey) Then
                        drgState.isMove = True
                        drgState.RightTum = hitTarget
                        done = True
                    End If
                    If Not done Then
                        If hitTarget Is hitGroup.Items.Last Then
                            drgState.isMove = True
                            drgState.LeftThum = hitTarget
                        ElseIf srcIndex - dstIndex <> 1 Then
                            If dstIndex < hitGroup.Items.Count - 1 Then
                                Dim nextThum As ThumbnailImage = hitGroup.GetThumbOfXsort(dstIndex + 1)
                                If Not IsNumeric(nextThum.SystemKey) Then
                                    drgState.isMove = True
                                    drgState.LeftThum = hitTarget
                                    drgState.RightTum = nextThum
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        End If

        ' With nothing hit, a drop left of every thumbnail targets the leftmost as RightTum, and
        ' one right of every thumbnail targets the rightmost as LeftThum. Each is cancelled when
        ' that thumbnail is in thum's own group.
        If hitGroup Is Nothing AndAlso
                        drgState.LeftThum Is Nothing AndAlso
                        drgState.RightTum Is Nothing Then
            'どのグループも選択していない場合
            If pt.X < minMaxXPair(0) AndAlso Not thum Is minMaxXThumPair(0) Then
                '最左端
                drgState.RightTum = minMaxXThumPair(0)
                If drgState.RightTum.group Is thum.group Then
                    drgState.RightTum = Nothing
                Else
                    drgState.isMove = True
                End If
            End If
            If pt.X > minMaxXPair(1) AndAlso Not thum Is minMaxXThumPair(1) Then
                '最右端
                drgState.LeftThum = minMaxXThumPair(1)
                If drgState.LeftThum.group Is thum.group Then
                    drgState.LeftThum = Nothing
                Else
                    drgState.isMove = True
                End If
            End If
        End If

        Return drgState

    End Function

    Private Sub groupMove(srcIcon As ThumbnailImage, descGroup As ThumbnailImageGroup)
        ' The source is found by actual membership, and the call returns when no group holds
        ' srcIcon.
        Dim target As IEnumerable(Of ThumbnailImageGroup) = items.Where(Function(group) group.Items.Contains(srcIcon))
        If Not target.Any Then
            Return
        End If
        Dim srcGroup As ThumbnailImageGroup = target.First
        ' As in LinkThumb, controllers follow a lone thumbnail only when the destination group has
        ' none.
        If srcGroup.Items.Count = 1 Then
            'group切り替えの際、移動先のグループにコントローラがなかった場合、
            'もとのグループからコントローラを移し替える.
            If Not descGroup.Controllers.Any Then
                For Each controllerRef In srcGroup.Controllers
                    Dim controller As CentralControllerImage = Nothing
                    If controllerRef.TryGetTarget(controller) Then
                        For Each item As CentralControllerImage In controller.OwnerCollection.Where(Function(c) c.GroupKey = srcGroup.Key)
                            item.GroupKey = descGroup.Key
                        Next

                        descGroup.Controllers.Add(New WeakReference(Of CentralControllerImage)(controller))
                    End If
                Next
                srcGroup.Controllers.Clear()
            End If
        End If
        srcGroup.Remove(srcIcon)
        ' The destination's MaxX is rounded to an Integer and used as srcIcon's X before it joins
        ' the group.
        Dim p As Integer = descGroup.MaxX
        srcIcon.X = p
        descGroup.Add(srcIcon)
    End Sub

    Private Sub removeEmptyGroups()
        ' Works on a snapshot so that Remove does not disturb the enumeration.
        Dim tempList As List(Of ThumbnailImageGroup) = items.ToList
        For idx As Integer = 0 To tempList.Count - 1
            Dim thums = tempList(idx).Items
            If Not thums.Any Then
                Remove(tempList(idx))
            End If
        Next
    End Sub
    ''' <summary>
    ''' First orders each group's items by BeforeX, with keys starting with a digit ahead of the
    ''' rest. X is assigned from MinX in steps of 10; these values only fix the order.
    ''' </summary>
    Private Sub refresh(Optional isMoveControllers = False)
        Dim tempList As List(Of ThumbnailImageGroup)

        For Each group In items.OrderBy(Function(ByVal item As ThumbnailImageGroup) item.MinX)
            Dim toLast As New List(Of ThumbnailImage)
            Dim leftPadThums As New List(Of ThumbnailImage)
            For Each thum In group.Items.OrderBy(Function(ByVal item As ThumbnailImage) item.BeforeX)
                If Text.RegularExpressions.Regex.IsMatch(thum.SystemKey, "^\d") Then
                    toLast.Add(thum)
                Else
                    leftPadThums.Add(thum)
                End If
            Next

            toLast.AddRange(leftPadThums)

            Dim nextMinX As Integer = group.MinX
            For Each thum In toLast
                thum.X = nextMinX
                nextMinX += 10
            Next
        Next
        ' Groups are then packed from 300. Each one starts at the running X plus its LeftPadding,
        ' and the next one begins 600 (520 + 80) past its largest item X. With zero padding and a
        ' group whose items reach 900, the next group starts at 1500. Every group must hold an
        ' item, because Max throws on an empty sequence.
        tempList = Me.OrderBy(Function(ByVal item As ThumbnailImageGroup) item.MinX).ToList

        '順番を表示位置に反映する.
        Dim minX As Double = 300
        For idx As Integer = 0 To tempList.Count - 1
            minX = minX + tempList(idx).LeftPadding
            tempList(idx).setMinX(minX)
            minX = tempList(idx).Items.Max(Function(item) item.X) + 520 + 80
        Next

    End Sub

    ''' <summary>
    ''' Adds a two-point polyline to the page with square corners, a solid style and a width of 8,
    ''' locks it against moving and resizing, and redraws it.
    ''' </summary>
    Private Sub drawLine(startPos As SdoPoint, endPos As SdoPoint)
        Dim line As SdoShape = _ts.SpgAddSdoPolylineShape(_ts.SdoPage.Shapes, GlobalModule.InputModeTypes.操作配線, 7)
        TryCast(line.Tag, ControlWire).Type = GlobalModule.ControlWireTypeKeys.CentralControl_TccLink
        line.Vertexes.Clear()
        line.Vertexes.Add(startPos.X, startPos.Y)
        line.Vertexes.Add(endPos.X, endPos.Y)
        line.VertexCornerType = SdoVertexCornerTypes.角
        line.LineWidth = 4 * 2
        line.LinePrintWidth.Items.Clear()
        line.LineStyle = System.Drawing.Drawing2D.DashStyle.Solid
        line.MoveLocked = True
        line.SizeLocked = True
        line.ZOrder(1)
        line.Refresh()
    End Sub

    ''' <summary>
    ''' Output of CheckMoveOrLink, read by MoveThumbnailImage. A link uses only LeftThum; a move
    ''' uses LeftThum and RightTum, and either may be Nothing.
    ''' </summary>
    Public Class DragState
        Public isLink As Boolean = False
        Public isMove As Boolean = False
        Public LeftThum As ThumbnailImage = Nothing
        Public RightTum As ThumbnailImage = Nothing

        Public Sub New()
            isLink = False
            isMove = False
            LeftThum = Nothing
            RightTum = Nothing
        End Sub

        ''' <summary>
        ''' True when neither a link nor a move was chosen.
        ''' </summary>
        Public ReadOnly Property NoState As Boolean
            Get
                Return Not isLink AndAlso Not isMove
            End Get
        End Property
    End Class
End Class
