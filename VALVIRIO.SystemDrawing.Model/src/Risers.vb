' Keeps the collection of riser objects for one tubing system consistent with their image shapes
' on the drawing page, their links to the risers on the floors above and below, and the vertical
' tubes and branches attached to them. Dragging is handled in two steps. ShapeMoving cancels a
' move when the snapped position is taken on the riser's own floor or on a linked floor.
' ShapeMoved then splits, joins or moves the riser, adjusts its neighbours through
' updateRelationRiser and records undo entries. RefreshRisers rebuilds the whole column set after
' edits: it regroups risers by position, assigns Rise, Middle and Descent types, adds or deletes
' risers, recomputes links from positions, then syncs branches and tubes. Links are held as keys,
' and 0 means no link.
Imports Belnedex.DrawingObjects
Imports VALVIRIO.Common
Imports System.Math
Imports VALVIRIO.SystemDrawing.Model.ACET_Rule


<Serializable()>
Partial Public Class Risers
    Inherits SpgDocumentCountKeyCollectionBase(Of Risers, Riser)

    ''' <summary>
    ''' Owning tubing system, which supplies the page, floors, branches and vertical tubes. It is
    ''' excluded from serialization, so a deserialized collection holds Nothing here until it is
    ''' given a system again.
    ''' </summary>
    <NonSerialized()>
    Private _tubingSystem As TubingSystem = Nothing

    ''' <summary>
    ''' Tags the collection with ObjectTypeKeys.立ち管 and keeps the owning system that every page,
    ''' floor, branch and tube operation goes through.
    ''' </summary>
    Public Sub New(document As Document, tubingSystem As TubingSystem)
        MyBase.New(document)
        Me._objectType = ObjectTypeKeys.立ち管
        Me._tubingSystem = tubingSystem
    End Sub

    Public ReadOnly Property TubingSystem As TubingSystem
        Get
            Return _tubingSystem
        End Get
    End Property

    ''' <summary>
    ''' Turns one riser into two on the same floor. dragRiser keeps its floor and gets the type and
    ''' image for one end, and a new riser created at the drop gets the opposite end and takes over
    ''' the link on its side of the chain. Example: a Top click on a Middle riser linked both ways
    ''' makes dragRiser a Descent that keeps its lower link. The new riser becomes a Rise that takes
    ''' the upper link, and the upper neighbour's lower link is repointed to the new key. When
    ''' dropRiser is given, the risers are joined instead.
    ''' </summary>
    Private Sub splitRiserObject(ByVal clickPosition As RISER_CLICK_POSITION, ByVal beforePin As SdoPoint, ByVal afterPin As SdoPoint,
                                 ByRef dragRiser As Riser, ByRef dropRiser As Riser, ByRef undoBuffer As SdoUndoBuffer)
        If dragRiser IsNot Nothing Then
            Dim rCls1 As RISER_TYPE_ENUM = RISER_TYPE_ENUM.Rise
            Dim rCls2 As RISER_TYPE_ENUM = RISER_TYPE_ENUM.Rise
            Dim img1 As System.Drawing.Image = Nothing
            Dim img2 As System.Drawing.Image = Nothing
            Dim pin1 As SdoPoint = beforePin
            Dim pin2 As SdoPoint = afterPin
            ' The click position decides which half rises and which descends. Top gives the
            ' dragged riser the descent image and the new riser the rise image; any other position
            ' gives the reverse.
            If clickPosition = RISER_CLICK_POSITION.Top Then
                rCls1 = RISER_TYPE_ENUM.Descent
                rCls2 = RISER_TYPE_ENUM.Rise
                img1 = Me.Document.ImageManager.GetImage("riser_descent")
                img2 = Me.Document.ImageManager.GetImage("riser_rise")
            Else
                rCls1 = RISER_TYPE_ENUM.Rise
                rCls2 = RISER_TYPE_ENUM.Descent
                img1 = Me.Document.ImageManager.GetImage("riser_rise")
                img2 = Me.Document.ImageManager.GetImage("riser_descent")
            End If
            ' The dragged riser is put back at beforePin with its new end type. Its Tag is set
            ' again so that hit tests on the shape still resolve to the riser.
            With dragRiser
                .Type = rCls1
                .Shape.Pin = pin1
                .Shape.Image = img1
                .Shape.Tag = dragRiser
                .Shape.Refresh()
            End With
            If dropRiser Is Nothing Then
                ' A new riser is created through the owning system's collection and placed on the
                ' dragged riser's floor and layer.
                dropRiser = _tubingSystem.Risers.Add()
                With dropRiser
                    .FloorKey = dragRiser.FloorKey
                    .Type = rCls2
                    ' The image is created at pin1 with a fixed 26 by 38 size and then snapped to
                    ' the 10-unit grid by moveOffsetShape. It is moved to pin2 only after the link
                    ' and undo steps below.
                    Dim sz As New SdoSize(26, 38)
                    dropRiser.Shape = _tubingSystem.SpgAddSdoImageShape(_tubingSystem.SdoPage.Shapes, pin1, sz, img2, ObjectTypeKeys.立ち管, CType(dragRiser.Shape.LayerKey, GlobalModule.ReservedLayerKeys), "")
                    .Shape.Pin = moveOffsetShape(.Shape)
                    .Shape.Tag = dropRiser
                End With
                ' SplitFlag is set on both halves so they can be told apart from risers that were
                ' not produced by a split.
                dragRiser.SplitFlag = True
                dropRiser.SplitFlag = True
                ' The link on the new riser's side moves off the dragged riser, which is left with
                ' 0 there. The neighbour's back-link is pointed at the new key, so each pair of
                ' linked risers still refers to each other.
                If rCls2 = RISER_TYPE_ENUM.Rise Then
                    dropRiser.UpperFloorRiserKey = dragRiser.UpperFloorRiserKey
                    dragRiser.UpperFloorRiserKey = 0
                    dropRiser.GetUpperRiser.LowerFloorRiserKey = dropRiser.Key
                Else
                    dropRiser.LowerFloorRiserKey = dragRiser.LowerFloorRiserKey
                    dragRiser.LowerFloorRiserKey = 0
                    dropRiser.GetLowerRiser.UpperFloorRiserKey = dropRiser.Key
                End If
                ' Any earlier Edit entry for the dragged shape is dropped so only one remains.
                ' Then Edit entries for both shapes and an Add entry for the new shape are
                ' recorded, all before the new shape is moved to pin2.
                If undoBuffer IsNot Nothing Then
                    Dim dragShapeKey As Integer = dragRiser.Shape.Key
                    Dim undoBufferItems = undoBuffer.Where(Function(row) row.ShapeKey = dragShapeKey AndAlso row.Action = SdoUndoActionTypes.Edit)
                    If undoBufferItems.Any Then
                        undoBuffer.Remove(undoBufferItems.First)
                    End If
                    undoBuffer.AddShape(SdoUndoActionTypes.Edit, dragRiser.Shape.Key, False, False)
                    undoBuffer.AddShape(SdoUndoActionTypes.Edit, dropRiser.Shape.Key, False, False)
                    undoBuffer.AddShape(SdoUndoActionTypes.Add, dropRiser.Shape.Key, False, False)
                End If
                dropRiser.Shape.Pin = pin2
                dropRiser.Shape.Refresh()
            Else
                ' With a riser already at the drop point there is nothing to split, so the two
                ' risers are merged.
                joinRiserObject(dragRiser, dropRiser, undoBuffer)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Uses the dragged riser's current pin as beforePin, so if the dragged riser is the one that
    ''' gets removed, it is removed from where it now stands.
    ''' </summary>
    Private Sub joinRiserObject(ByRef dragRiser As Riser, ByRef dropRiser As Riser, ByRef undoBuffer As SdoUndoBuffer)
        joinRiserObject(dragRiser, dropRiser, undoBuffer, dragRiser.Shape.Pin)
    End Sub

    ''' <summary>
    ''' Merges two risers on one floor into a single Middle riser, and the one with the smaller key
    ''' survives. Example: drag key 5 and drop key 8. Riser 5 takes riser 8's links (RelinkRiser
    ''' with movePosLost True, so the linked neighbours move to riser 8's pin), moves onto riser 8's
    ''' pin and riser 8 is deleted. With drag key 9 and drop key 8, riser 9 is first put back at
    ''' beforePin, riser 8 takes its links and riser 9 is deleted. Nothing happens when either riser
    ''' is Nothing.
    ''' </summary>
    Private Sub joinRiserObject(ByRef dragRiser As Riser, ByRef dropRiser As Riser, ByRef undoBuffer As SdoUndoBuffer, ByVal beforePin As SdoPoint)
        If dragRiser IsNot Nothing AndAlso dropRiser IsNot Nothing Then
            If dragRiser.Key < dropRiser.Key Then
                With dragRiser
                    RelinkRiser(dragRiser, dropRiser, True, False, False)
                    .Type = RISER_TYPE_ENUM.Middle
                    .Shape.Pin = dropRiser.Shape.Pin
                    .RefreshShapeImage()
                End With
                removeRiserObject(dropRiser, undoBuffer)
            Else
                dragRiser.Shape.Pin = beforePin
                With dropRiser
                    RelinkRiser(dropRiser, dragRiser, False, False, False)
                    .Type = RISER_TYPE_ENUM.Middle
                    .Shape.Pin = dropRiser.Shape.Pin
                    .RefreshShapeImage()
                End With
                removeRiserObject(dragRiser, undoBuffer)
            End If
            ' All page shapes are refreshed because neighbours on other floors may have been moved
            ' by RelinkRiser.
            _tubingSystem.SdoPage.Shapes.RefreshAll()
        End If
    End Sub

    ''' <summary>
    ''' Handles a neighbouring riser that is not Middle while its partner is being dragged. Without
    ''' an explicit drop target, the method looks on the same floor for another riser whose
    ''' rectangle contains afterPin and joins with it if one is found. Otherwise the riser is moved
    ''' to afterPin, snapped to the grid, after an Edit undo entry is recorded.
    ''' </summary>
    Private Sub moveRiserObject(ByVal clickPosition As RISER_CLICK_POSITION, ByVal beforePin As SdoPoint, ByVal afterPin As SdoPoint,
                                 ByRef dragRiser As Riser, ByRef dropRiser As Riser, ByRef undoBuffer As SdoUndoBuffer)
        If dragRiser IsNot Nothing Then
            If dropRiser Is Nothing Then
                Dim backRiser As Riser
                backRiser = SearchRiserFromFloorSdoPoint(dragRiser.Floor, afterPin, dragRiser)
                If backRiser Is Nothing Then
                    If undoBuffer IsNot Nothing Then
                        undoBuffer.AddShape(SdoUndoActionTypes.Edit, dragRiser.Shape.Key, False, False)
                    End If
                    dragRiser.Shape.Pin = afterPin
                    dragRiser.Shape.Pin = moveOffsetShape(dragRiser.Shape)
                    dragRiser.Shape.Refresh()
                Else
                    joinRiserObject(dragRiser, backRiser, undoBuffer)
                End If
            Else
                joinRiserObject(dragRiser, dropRiser, undoBuffer)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Deletes a riser together with its vertical tube and branch. The Delete undo entry is
    ''' recorded first, while the shape still exists. The shape is taken out of the selection before
    ''' it is removed from the page. The page removal and the collection removal are each guarded by
    ''' Contains, so both steps are skipped when the shape or riser is already gone.
    ''' </summary>
    Private Sub removeRiserObject(ByRef riser As Riser, ByRef undoBuffer As SdoUndoBuffer)
        If riser IsNot Nothing Then
            If undoBuffer IsNot Nothing Then
                undoBuffer.AddShape(Belnedex.DrawingObjects.SdoUndoActionTypes.Delete, riser.Shape.Key, False, False)
            End If
            If riser.Tube IsNot Nothing Then _tubingSystem.VerticalTubes.Remove(riser.TubeKey)
            If riser.Branch IsNot Nothing Then _tubingSystem.Branches.Remove(riser.BranchKey)
            If _tubingSystem.SdoPage.Shapes.Selection.Contains(riser.Shape.Key) Then
                _tubingSystem.SdoPage.Shapes.Selection.Remove(riser.Shape.Key)
            End If
            If _tubingSystem.SdoPage.Shapes.Contains(riser.Shape.Key) Then
                _tubingSystem.SdoPage.Shapes.Remove(riser.Shape.Key, True)
            End If
            If Me.Contains(riser.Key) Then
                Me.Remove(riser.Key)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Snaps a shape's pin to the 10-unit grid.
    ''' </summary>
    Private Function moveOffsetShape(ByVal shape As SdoShape) As SdoPoint
        Return moveOffsetShapeGrid(shape.Pin)
    End Function

    ''' <summary>
    ''' Rounds each coordinate to a multiple of 10, with a remainder of 5 going up. Example: X 23
    ''' gives (23+5)\10 = 2, so the offset is 23-20 = 3 and the result is 20. X 25 gives 30\10 = 3,
    ''' so the result is 30. The returned point is pin minus offset, which is the rounded value
    ''' itself.
    ''' </summary>
    Private Function moveOffsetShapeGrid(ByVal shapePin As SdoPoint) As SdoPoint
        Dim ofspt As New SdoPoint(shapePin.X - (CLng(shapePin.X + 5) \ 10) * 10, shapePin.Y - (CLng(shapePin.Y + 5) \ 10) * 10)
        Return New SdoPoint(shapePin.X - ofspt.X, shapePin.Y - ofspt.Y)
    End Function

    ''' <summary>
    ''' Returns the centre of the 200-unit block that contains the pin. Example: X 450 gives 450\200
    ''' = 2, so the block centre is 2*200+100 = 500. X 199 gives 100.
    ''' </summary>
    Private Function moveOffsetShapeBlock(ByVal shapePin As SdoPoint) As SdoPoint
        Dim ofspt As New SdoPoint(shapePin.X - ((CLng(shapePin.X) \ 200) * 200 + 100), shapePin.Y - ((CLng(shapePin.Y) \ 200) * 200 + 100))
        Return New SdoPoint(shapePin.X - ofspt.X, shapePin.Y - ofspt.Y)
    End Function

    ''' <summary>
    ''' Single-column normalisation that walks floors from lowest to highest elevation and carries
    ''' the pin of the column in downHeight. On the lowest floor, the lowest-key riser becomes a
    ''' Rise and the others are deleted. On the top floor, the lowest-key riser becomes a Descent,
    ''' is moved to the carried pin and the others are deleted. Middle floors are made to pass the
    ''' column on, and AddFloorFlag is cleared on every riser that was visited.
    ''' </summary>
    Private Sub deflagRisers()
        Dim floorIndex As Integer = 0
        Dim maxFloor As Integer = _tubingSystem.Floors.Count
        Dim tempFlag As Boolean = True
        Dim downHeight As New SdoPoint
        For Each floorItem In _tubingSystem.Floors.OrderBy(Function(row) row.Elevation)
            Dim list = GetFloorRiser(floorItem.Key)
            If floorIndex = 0 Then
                tempFlag = True
                For Each item As Riser In list.OrderBy(Function(row) row.Key)
                    If tempFlag Then
                        item.Type = RISER_TYPE_ENUM.Rise
                        downHeight = item.Shape.Pin
                    Else
                        removeRiserObject(item, Nothing)
                    End If
                    tempFlag = False
                Next
            ElseIf floorIndex = maxFloor - 1 Then
                tempFlag = True
                For Each item As Riser In list.OrderBy(Function(row) row.Key)
                    If tempFlag Then
                        item.Type = RISER_TYPE_ENUM.Descent
                        item.Shape.Pin = downHeight
                    Else
                        removeRiserObject(item, Nothing)
                    End If
                    tempFlag = False
                Next
            Else
                ' A lone riser on a middle floor passes straight through. A newly added floor
                ' copies the column position. Otherwise, when its pin differs from the column, it
                ' is split with a Bottom click, so a new Descent is moved to the incoming position
                ' while the original stays where it is as a Rise, and the column continues from
                ' there.
                If list.Count = 1 Then
                    Dim singleRiser As Riser = list.First
                    singleRiser.Type = RISER_TYPE_ENUM.Middle
                    If singleRiser.AddFloorFlag Then
                        singleRiser.Shape.Pin = downHeight
                    Else
                        If singleRiser.Shape.Pin.X <> downHeight.X OrElse singleRiser.Shape.Pin.Y <> downHeight.Y Then
                            splitRiserObject(RISER_CLICK_POSITION.Bottom, singleRiser.Shape.Pin, downHeight, singleRiser, Nothing, Nothing)
                            downHeight = singleRiser.Shape.Pin
                        End If
                    End If
                Else
                    ' With several risers, one non-Rise riser is chosen (highest Type value, then
                    ' highest Key) to receive the column as a Descent at downHeight. One
                    ' non-Descent riser (lowest Type value, then lowest Key) is chosen to carry it
                    ' upward as a Rise.
                    Dim rmvRiser As Riser = list.Where(Function(row) row.Type <> RISER_TYPE_ENUM.Rise).OrderByDescending(Function(row) row.Type).ThenByDescending(Function(row) row.Key).First
                    rmvRiser.Type = RISER_TYPE_ENUM.Descent
                    rmvRiser.Shape.Pin = downHeight
                    Dim upRiser As Riser = list.Where(Function(row) row.Type <> RISER_TYPE_ENUM.Descent).OrderBy(Function(row) row.Type).ThenBy(Function(row) row.Key).First
                    upRiser.Type = RISER_TYPE_ENUM.Rise
                    ' If the chosen Rise already stands exactly where the column arrives, the two
                    ' are joined into one pass-through riser. Otherwise the column continues
                    ' upward from the Rise riser's own position.
                    If downHeight.X = upRiser.Shape.Pin.X AndAlso downHeight.Y = upRiser.Shape.Pin.Y Then
                        joinRiserObject(upRiser, rmvRiser, Nothing)
                        If upRiser IsNot Nothing Then
                            upRiser.Type = RISER_TYPE_ENUM.Middle
                            downHeight = upRiser.Shape.Pin
                        ElseIf rmvRiser IsNot Nothing Then
                            rmvRiser.Type = RISER_TYPE_ENUM.Middle
                            downHeight = rmvRiser.Shape.Pin
                        End If
                    Else
                        downHeight = upRiser.Shape.Pin
                    End If
                End If
            End If
            For Each riserItem As Riser In list
                riserItem.AddFloorFlag = False
            Next

            floorIndex += 1
        Next
    End Sub

    ''' <summary>
    ''' Multi-column normalisation run by RefreshRisers. First, each riser becomes a one-entry group
    ''' with its floor index in elevation order. Groups at the same pin are then merged into column
    ''' groups. Each column is walked from its bottom floor: types are assigned, gaps are filled
    ''' with new risers where the floors between are free, and risers that cannot form a column are
    ''' deleted. Finally, every floor below the top that lacks an upward riser gets a Rise and
    ''' Descent pair.
    ''' </summary>
    Private Sub deflagRisersMulti()
        ' Deferred query, so orderedFloors(i) and Count re-sort the floors each time they are
        ' used. The index i is the floor's position by elevation, starting at 0 for the lowest
        ' floor.
        Dim orderedFloors = From row In _tubingSystem.Floors Order By row.Elevation

        Dim checkRiserList As New List(Of CheckRiserGroup)
        For Each riserItem As Riser In From row In Me Order By row.Floor.Elevation
            Dim floorNo As Integer = 0
            ' floorNo is the position of the riser's floor in elevation order. If the floor is not
            ' found, it ends up equal to the number of floors.
            For Each f As Floor In orderedFloors
                If riserItem.Floor.Key = f.Key Then
                    Exit For
                End If
                floorNo += 1
            Next
            Dim rG As New CheckRiserGroup(riserItem, floorNo)
            checkRiserList.Add(rG)
        Next

        Dim checkRiserResultList As New List(Of CheckRiserGroup)
        ' Each pass handles exactly one pending group, the first in the list, and removes it from
        ' checkRiserList. Its single riser is either merged into a result group at the same pin or
        ' the group becomes a new result group. The Exit For statements are needed because the
        ' list being enumerated has just been modified.
        Do
            Dim rgFind As Boolean = False
            For Each rGA As CheckRiserGroup In checkRiserList
                For Each rGS As CheckRiserGroup In checkRiserResultList
                    ' Positions are compared as integer points, so risers group only when their
                    ' rounded pins are equal.
                    If rGS.IsSamePos(rGA._sdoPin) Then
                        Select Case rGS.IsLinkFloor(rGA._riserList.Item(0)._floorIndex)
                            ' A riser on a floor already covered by the column makes that floor's
                            ' entry Middle. The newcomer goes into the combine list and is deleted
                            ' later.
                            Case CheckRiserGroup.linkCondition.Overlap
                                For Each rp As RiserParam In rGS._riserList
                                    If rp._floorIndex = rGA._riserList.Item(0)._floorIndex Then
                                        rp._type = RISER_TYPE_ENUM.Middle
                                        Exit For
                                    End If
                                Next
                                rGS._combineList.Add(rGA._riserList.Item(0))
                                checkRiserList.Remove(rGA)
                                rgFind = True
                            ' A riser on the floor next to the column's range extends it, and the
                            ' column is marked valid so it survives even if no gap filling happens
                            ' later.
                            Case CheckRiserGroup.linkCondition.Just
                                rGS._riserList.Add(rGA._riserList.Item(0))
                                rGS._validPosFlag = True
                                checkRiserList.Remove(rGA)
                                rgFind = True
                            ' A riser further away is still added to the column. Whether the gap
                            ' can be bridged is decided later from the free floors between.
                            Case CheckRiserGroup.linkCondition.Leave
                                rGS._riserList.Add(rGA._riserList.Item(0))
                                checkRiserList.Remove(rGA)
                                rgFind = True
                        End Select
                        Exit For
                    End If
                Next
                ' When no result group at the same pin accepted the riser, its own group becomes a
                ' new column.
                If rgFind Then Exit For
                checkRiserResultList.Add(rGA)
                checkRiserList.Remove(rGA)
                Exit For
            Next
        Loop While checkRiserList.Count <> 0

        For Each rG As CheckRiserGroup In checkRiserResultList
            ' Entries are sorted by floor index so the walk below goes from the lowest floor
            ' upward.
            rG._riserList.Sort(Function(x, y) x._floorIndex - y._floorIndex)
            ' _floorParam gets one slot per floor index (plus one spare). Each slot holds a
            ' disposeCondition code for the column's pin on that floor: 0 another shape, 1 free, 2
            ' riser. Slots are set to 2 once a riser is added and to 1 once a riser is queued for
            ' deletion.
            ReDim rG._floorParam(orderedFloors.Count)
            For si As Integer = 0 To orderedFloors.Count - 1
                rG._floorParam(si) = checkExistsShapeInFloorDetail(New SdoPoint(rG._sdoPin.X, rG._sdoPin.Y), orderedFloors(si).Key)
            Next

            ' downHeight is the floor index of the last riser accepted into the current run.
            ' tmpType Rise means the walk is looking for the start of a run, and Descent means it
            ' is inside one. upRiserFlag makes the next riser close the run as a Descent.
            Dim downHeight As Integer = 0
            Dim tmpType As RISER_TYPE_ENUM = RISER_TYPE_ENUM.Rise
            Dim upRiserFlag As Boolean = False
            For rgIndex As Integer = 0 To rG._riserList.Count - 1
                Dim rP As RiserParam = rG._riserList(rgIndex)
                Dim rItem As Riser = Me.Item(rP._key)
                If tmpType = RISER_TYPE_ENUM.Rise Then
                    If upRiserFlag Then
                        rItem.Type = RISER_TYPE_ENUM.Descent
                        downHeight = rP._floorIndex
                        upRiserFlag = False
                    Else
                        ' A run cannot start with a Descent. If the floor just below is free, a
                        ' Rise is added there and the column becomes valid. Otherwise this riser
                        ' is queued for deletion and its floor counts as free again.
                        If rItem.Type = RISER_TYPE_ENUM.Descent Then
                            Dim upIndex As Integer = rP._floorIndex - 1
                            ' Example: a Descent on floor index 2 with _floorParam(1) = 1 gets a
                            ' new Rise on floor 1, and slot 1 becomes 2.
                            If rP._floorIndex > 0 AndAlso rG._floorParam(upIndex) = 1 Then
                                AddShapeAccessory(RISER_TYPE_ENUM.Rise, rG._sdoPin, orderedFloors(upIndex).Key)
                                rG._floorParam(upIndex) = 2
                                rG._validPosFlag = True
                            Else
                                rG._combineList.Add(rP)
                                rG._floorParam(rP._floorIndex) = 1
                            End If
                        Else
                            ' Any other riser starts a run as a Rise. If it is the column's last
                            ' entry and the floor above is free, a closing Descent is added there.
                            rItem.Type = RISER_TYPE_ENUM.Rise
                            downHeight = rP._floorIndex
                            tmpType = RISER_TYPE_ENUM.Descent
                            Dim dnIndex As Integer = rP._floorIndex + 1
                            If rgIndex = rG._riserList.Count - 1 AndAlso rP._floorIndex < orderedFloors.Count - 1 AndAlso rG._floorParam(dnIndex) = 1 Then
                                AddShapeAccessory(RISER_TYPE_ENUM.Descent, rG._sdoPin, orderedFloors(dnIndex).Key)
                                rG._floorParam(dnIndex) = 2
                                rG._validPosFlag = True
                            End If
                        End If
                    End If
                Else
                    ' A gap of one or more floors lies between the last accepted riser and this
                    ' one. Example: downHeight 1 and floor index 4 leave floors 2 and 3 to bridge.
                    If downHeight + 1 < rP._floorIndex Then
                        If rItem.Type = RISER_TYPE_ENUM.Descent OrElse rItem.Type = RISER_TYPE_ENUM.Middle Then
                            Dim tmpCount As Integer = 0
                            ' Counts the floors directly above the run that are free, stopping at
                            ' the first one that is not.
                            For i As Integer = downHeight + 1 To rP._floorIndex - 1
                                If rG._floorParam(i) <> 1 Then Exit For
                                tmpCount += 1
                            Next
                            ' If the floor directly above is not free, the run cannot continue.
                            ' The previous riser is queued for deletion, the walk restarts in
                            ' search mode, and rgIndex is stepped back so the current riser is
                            ' handled again.
                            If tmpCount <= 0 Then
                                rG._combineList.Add(rG._riserList(rgIndex - 1))
                                rG._floorParam(rG._riserList(rgIndex - 1)._floorIndex) = 1
                                tmpType = RISER_TYPE_ENUM.Rise
                                rgIndex -= 1
                                Continue For
                            Else
                                ' Only part of the gap is free. A Descent is added on the first
                                ' free floor to close the run there, and the current riser is
                                ' handled again as the start of a new run.
                                If tmpCount < rP._floorIndex - downHeight - 1 Then
                                    AddShapeAccessory(RISER_TYPE_ENUM.Descent, rG._sdoPin, orderedFloors(downHeight + 1).Key)
                                    rG._floorParam(downHeight + 1) = 2
                                    rG._validPosFlag = True
                                    tmpType = RISER_TYPE_ENUM.Rise
                                    rgIndex -= 1
                                    Continue For
                                Else
                                    ' The whole gap is free, so a Middle riser is added on each
                                    ' gap floor and the column becomes continuous.
                                    For i As Integer = downHeight + 1 To rP._floorIndex - 1
                                        If rG._floorParam(i) = 1 Then
                                            AddShapeAccessory(RISER_TYPE_ENUM.Middle, rG._sdoPin, orderedFloors(i).Key)
                                            rG._floorParam(i) = 2
                                            rG._validPosFlag = True
                                        End If
                                    Next
                                End If
                            End If
                        Else
                            ' A Rise after a gap cannot continue the run. The previous riser is
                            ' queued for deletion and the current one is then typed below.
                            rG._combineList.Add(rG._riserList(rgIndex - 1))
                            rG._floorParam(rG._riserList(rgIndex - 1)._floorIndex) = 1
                        End If
                    End If
                    ' Inside a run, a Rise or Middle becomes Middle unless it is the column's last
                    ' entry, in which case it closes the run as a Descent.
                    If rItem.Type = RISER_TYPE_ENUM.Rise OrElse rItem.Type = RISER_TYPE_ENUM.Middle Then
                        If rgIndex = rG._riserList.Count - 1 Then
                            rItem.Type = RISER_TYPE_ENUM.Descent
                            downHeight = rP._floorIndex
                            tmpType = RISER_TYPE_ENUM.Rise
                        Else
                            rItem.Type = RISER_TYPE_ENUM.Middle
                            downHeight = rP._floorIndex
                        End If
                    Else
                        ' A Descent that is second to last closes the run when the last entry is
                        ' below the top floor. On the top floor it is made Middle instead, and
                        ' upRiserFlag forces the last entry to become a Descent.
                        If rgIndex + 1 = rG._riserList.Count - 1 Then
                            If rG._riserList(rgIndex + 1)._floorIndex + 1 < orderedFloors.Count Then
                                rItem.Type = RISER_TYPE_ENUM.Descent
                                downHeight = rP._floorIndex
                                tmpType = RISER_TYPE_ENUM.Rise
                            Else
                                rItem.Type = RISER_TYPE_ENUM.Middle
                                downHeight = rP._floorIndex
                                upRiserFlag = True
                            End If
                        Else
                            If rgIndex = rG._riserList.Count - 1 Then
                                rItem.Type = RISER_TYPE_ENUM.Descent
                                downHeight = rP._floorIndex
                                tmpType = RISER_TYPE_ENUM.Rise
                            Else
                                rItem.Type = RISER_TYPE_ENUM.Descent
                                downHeight = rP._floorIndex
                                tmpType = RISER_TYPE_ENUM.Rise
                            End If
                        End If
                    End If
                End If
            Next
            ' A column that never became valid through adjacency or gap filling is deleted
            ' entirely. Each riser is unlinked without joining its neighbours.
            If rG._validPosFlag = False Then
                For Each rP As RiserParam In rG._riserList
                    If Contains(rP._key) Then
                        Dim rItem As Riser = Me.Item(rP._key)
                        UnlinkRiser(rItem, False, False)
                        removeRiserObject(rItem, Nothing)
                    End If
                Next
            End If
            ' Risers queued for deletion are removed after the walk so that the indexes used
            ' during the walk stayed stable.
            For Each rP As RiserParam In rG._combineList
                If Contains(rP._key) Then
                    Dim rItem As Riser = Me.Item(rP._key)
                    UnlinkRiser(rItem, False, False)
                    removeRiserObject(rItem, Nothing)
                End If
            Next
        Next

        ' Every floor except the top needs at least one riser that is not a Descent. Otherwise
        ' nothing would lead up to the next floor, so a position usable on both this floor and the
        ' one above is searched for.
        For floorIndex As Integer = 0 To orderedFloors.Count - 2
            Dim floorRisers As IEnumerable(Of Riser) = GetFloorRiser(orderedFloors(floorIndex).Key)
            Dim flgFound As Boolean = False
            For Each r As Riser In floorRisers
                If r.Type <> RISER_TYPE_ENUM.Descent Then
                    flgFound = True
                    Exit For
                End If
            Next
            If flgFound = False Then
                ' Diagonal scan over block centres. Start point h is the centre of block column h
                ' in the last block row, and each step moves one block left and one block up until
                ' X is no longer positive. Example: h 2 with 5 block rows visits (500,900),
                ' (300,700) and (100,500).
                For h As Integer = 0 To 30
                    Dim pt As New SdoPoint(100 + h * 200, _tubingSystem.CanvasBlockCount_Y * 200 - 100)
                    Do While pt.X > 0
                        Dim tmpResult As disposeCondition = checkExistsShapeInFloorDetail(pt, orderedFloors(floorIndex).Key)
                        Dim uppResult As disposeCondition = checkExistsShapeInFloorDetail(pt, orderedFloors(floorIndex + 1).Key)
                        ' Possible is 1 and ExistRiser is 2, so this accepts a free spot or a
                        ' riser on both floors and rejects any other shape.
                        If tmpResult >= disposeCondition.Possible AndAlso uppResult >= disposeCondition.Possible Then
                            Dim replace = New With {.pos = pt}
                            Dim uprRiser As Riser = Nothing
                            Dim uppRiser As IEnumerable(Of Riser) = Nothing
                            ' An existing riser on the lower floor is reused only if it is a
                            ' Descent; its pin becomes the target. Any other riser there makes the
                            ' scan move on.
                            If tmpResult = disposeCondition.ExistRiser Then
                                uprRiser = getExistsShapeToRiserInFloor(pt, orderedFloors(floorIndex).Key)
                                If uprRiser IsNot Nothing AndAlso uprRiser.Type = RISER_TYPE_ENUM.Descent Then
                                    replace = New With {.pos = uprRiser.Shape.Pin}
                                Else
                                    pt.X -= 200
                                    pt.Y -= 200
                                    Continue Do
                                End If
                            End If
                            ' On the upper floor only a Rise at the target pin can be reused, and
                            ' its pin becomes the final target.
                            If uppResult = disposeCondition.ExistRiser Then
                                uppRiser = (From row In Me Where row.FloorKey = orderedFloors(floorIndex + 1).Key AndAlso row.Shape.Pin.Equals(replace.pos) AndAlso row.Type = RISER_TYPE_ENUM.Rise)
                                If uppRiser Is Nothing OrElse Not uppRiser.Any Then
                                    pt.X -= 200
                                    pt.Y -= 200
                                    Continue Do
                                Else
                                    replace = New With {.pos = uppRiser.First.Shape.Pin}
                                End If
                            End If
                            ' The lower floor gets a new Rise at a free spot, or its existing
                            ' Descent is turned into a Middle.
                            If tmpResult = disposeCondition.Possible Then
                                AddShapeAccessory(RISER_TYPE_ENUM.Rise, replace.pos.ToPoint, orderedFloors(floorIndex).Key)
                            Else
                                If tmpResult = disposeCondition.ExistRiser Then
                                    If uprRiser IsNot Nothing AndAlso uprRiser.Type = RISER_TYPE_ENUM.Descent Then
                                        uprRiser.Type = RISER_TYPE_ENUM.Middle
                                    End If
                                End If
                            End If
                            ' The upper floor gets a new Descent at a free spot, or its existing
                            ' Rise is turned into a Middle.
                            If uppResult = disposeCondition.Possible Then
                                AddShapeAccessory(RISER_TYPE_ENUM.Descent, replace.pos.ToPoint, orderedFloors(floorIndex + 1).Key)
                            ElseIf uppResult = disposeCondition.ExistRiser Then
                                If uppRiser IsNot Nothing AndAlso uppRiser.Any Then uppRiser.First.Type = RISER_TYPE_ENUM.Middle
                            End If
                            ' Leaves the h loop, so each floor gets at most one new connection.
                            Exit For
                        Else
                            pt.X -= 200
                            pt.Y -= 200
                        End If
                    Loop
                Next
            End If
        Next
    End Sub

    ''' <summary>
    ''' Reduces the risers to one column. First, any riser whose link points at a key no longer in
    ''' the collection is deleted. Each deletion restarts the scan, because it changes the
    ''' collection and can leave other links dangling, and the loop stops after a full pass deletes
    ''' nothing. Then, on each floor, only the first Rise or Middle riser is kept; the others are
    ''' unlinked with their neighbours joined and then deleted.
    ''' </summary>
    Private Sub deflagRisersMultiToSingle()
        Dim tmpFlag As Boolean
        Do
            tmpFlag = False
            For Each r As Riser In Me
                If r.UpperFloorRiserKey > 0 AndAlso Not Me.Contains(r.UpperFloorRiserKey) Then
                    removeRiserObject(r, Nothing)
                    tmpFlag = True
                    Exit For
                End If
                If r.LowerFloorRiserKey > 0 AndAlso Not Me.Contains(r.LowerFloorRiserKey) Then
                    removeRiserObject(r, Nothing)
                    tmpFlag = True
                    Exit For
                End If
            Next
        Loop While tmpFlag = True

        For Each f As Floor In From row In _tubingSystem.Floors Order By row.Elevation
            Dim flgLoop As Boolean
            Do
                flgLoop = False
                Dim riserFlag As Boolean = False
                For Each r In From row In GetFloorRiser(f.Key) Where row.Type = RISER_TYPE_ENUM.Rise OrElse row.Type = RISER_TYPE_ENUM.Middle
                    If riserFlag = False Then
                        riserFlag = True
                    Else
                        UnlinkRiser(r)
                        removeRiserObject(r, Nothing)
                        flgLoop = True
                        Exit For
                    End If
                Next
            Loop While flgLoop
        Next
    End Sub

    ''' <summary>
    ''' Keeps the neighbours of a dragged riser in line with it. Pass 0 handles the floor above and
    ''' is skipped for a Bottom click. Pass 1 handles the floor below and is skipped for a Top
    ''' click, so a Middle click handles both. A Middle neighbour is split at the end facing away
    ''' from the drag, so part of it stays at beforePin while the other part follows to afterPin.
    ''' Any other neighbour is moved, or joined with the drop riser's neighbour on the same side.
    ''' </summary>
    Private Sub updateRelationRiser(ByVal clickPosition As RISER_CLICK_POSITION, ByVal beforePin As SdoPoint, ByVal afterPin As SdoPoint,
                                    ByRef dragRiser As Riser, ByRef dropRiser As Riser, ByRef undoBuffer As SdoUndoBuffer)
        For i As Integer = 0 To 1
            If i = 0 AndAlso clickPosition = RISER_CLICK_POSITION.Bottom Then Continue For
            If i = 1 AndAlso clickPosition = RISER_CLICK_POSITION.Top Then Continue For
            Dim upRiser As Riser = Nothing
            Dim dnRiser As Riser = Nothing
            Dim dropRiserPin As RISER_CLICK_POSITION = RISER_CLICK_POSITION.Top
            If i = 0 Then
                If dragRiser IsNot Nothing Then upRiser = dragRiser.GetUpperRiser
                If dropRiser IsNot Nothing Then dnRiser = dropRiser.GetUpperRiser
                dropRiserPin = RISER_CLICK_POSITION.Bottom
            Else
                If dragRiser IsNot Nothing Then upRiser = dragRiser.GetLowerRiser
                If dropRiser IsNot Nothing Then dnRiser = dropRiser.GetLowerRiser
                dropRiserPin = RISER_CLICK_POSITION.Top
            End If
            If upRiser IsNot Nothing Then
                If upRiser.Type = RISER_TYPE_ENUM.Middle Then
                    splitRiserObject(dropRiserPin, beforePin, afterPin, upRiser, dnRiser, undoBuffer)
                Else
                    moveRiserObject(dropRiserPin, beforePin, afterPin, upRiser, dnRiser, undoBuffer)
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Rebuilds every link from positions alone. The upper link is the riser with an identical pin
    ''' on the nearest higher elevation, and the lower link is the one on the nearest lower
    ''' elevation; risers at equal elevation are never linked. A Rise then drops its lower link and
    ''' a Descent drops its upper link. Example: risers at one pin on elevations 0, 3000 and 6000
    ''' get links 0↔3000↔6000.
    ''' </summary>
    Private Sub refreshRisersNextFloorKey()
        For Each r As Riser In Me
            Dim lr = r
            Dim upRiser = From row In Me Where row.Shape.Pin.Equals(lr.Shape.Pin) AndAlso row.Floor.Elevation > lr.Floor.Elevation Order By row.Floor.Elevation
            If upRiser IsNot Nothing AndAlso upRiser.Any Then
                r.UpperFloorRiserKey = upRiser.First.Key
            Else
                r.UpperFloorRiserKey = 0
            End If
            Dim downRiser = From row In Me Where row.Shape.Pin.Equals(lr.Shape.Pin) AndAlso row.Floor.Elevation < lr.Floor.Elevation Order By row.Floor.Elevation Descending
            If downRiser IsNot Nothing AndAlso downRiser.Any Then
                r.LowerFloorRiserKey = downRiser.First.Key
            Else
                r.LowerFloorRiserKey = 0
            End If
            If r.Type = RISER_TYPE_ENUM.Rise Then
                r.LowerFloorRiserKey = 0
            ElseIf r.Type = RISER_TYPE_ENUM.Descent Then
                r.UpperFloorRiserKey = 0
            End If
        Next
    End Sub

    ''' <summary>
    ''' Syncs branches with the IsBranch state. A riser that needs a branch gets one created if
    ''' missing and its automatic direction set. Any other riser loses its branch and gets BranchKey
    ''' 0. Every image is refreshed afterwards.
    ''' </summary>
    Private Sub refreshRisersBrunch()
        For Each r As Riser In Me
            If r.IsBranch Then
                If r.Branch Is Nothing Then
                    Dim br As Branch = Me._tubingSystem.Branches.Add()
                    r.BranchKey = br.Key
                End If
                setBrunchDirection(r)
            Else
                If r.Branch IsNot Nothing Then Me._tubingSystem.Branches.Remove(r.Branch)
                r.BranchKey = 0
            End If
        Next
        Me.RefreshAllShapeImage()
    End Sub

    ''' <summary>
    ''' On the floor at elevation 0, the direction depends on the first incoming item. With none it
    ''' is None. For a tube, the end segment touching the riser gives a tube direction that maps to
    ''' the opposite branch side, for example Left to Right and Top to Down. For a riser, it is
    ''' Descent when that riser's floor is above 0 and Rise otherwise. On other floors, it is Rise
    ''' above 0 and Descent below 0.
    ''' </summary>
    Private Sub setBrunchDirection(ByRef riser As Riser)
        If riser IsNot Nothing AndAlso riser.Branch IsNot Nothing Then
            If riser.Floor.Elevation = 0 Then
                If riser.InItems.Count = 0 Then
                    riser.Branch.AutomaticDirection = AutomaticBranchDirectionKeys.None
                Else
                    If TypeOf riser.InItems(0) Is Tube Then
                        Dim inTube As Tube = Nothing
                        inTube = CType(riser.InItems(0), Tube)
                        If inTube IsNot Nothing AndAlso inTube.Shape IsNot Nothing Then
                            Dim plShape As SdoPolylineShape = inTube.Shape
                            Dim pinpt As SdoPoint
                            Dim nextpt As SdoPoint
                            ' The polyline end that coincides with the riser pin is chosen, and
                            ' its neighbouring vertex gives the segment, so the tube needs at
                            ' least two vertexes.
                            If riser.Shape.Pin.Identical(plShape.Vertexes.Item(0)) Then
                                pinpt = plShape.Vertexes.Item(0)
                                nextpt = plShape.Vertexes.Item(1)
                            Else
                                pinpt = plShape.Vertexes.Item(plShape.Vertexes.Count - 1)
                                nextpt = plShape.Vertexes.Item(plShape.Vertexes.Count - 2)
                            End If
                            Select Case GetLineDirection(riser.Shape.Pin, pinpt, nextpt)
                                Case TubeDirectionKeys.Left
                                    riser.Branch.AutomaticDirection = AutomaticBranchDirectionKeys.Right
                                Case TubeDirectionKeys.Top
                                    riser.Branch.AutomaticDirection = AutomaticBranchDirectionKeys.Down
                                Case TubeDirectionKeys.Right
                                    riser.Branch.AutomaticDirection = AutomaticBranchDirectionKeys.Left
                                Case TubeDirectionKeys.Bottom
                                    riser.Branch.AutomaticDirection = AutomaticBranchDirectionKeys.Up
                            End Select
                        End If
                    ElseIf TypeOf riser.InItems(0) Is Riser Then
                        If CType(riser.InItems(0), Riser).Floor.Elevation > 0 Then
                            riser.Branch.AutomaticDirection = AutomaticBranchDirectionKeys.Descent
                        Else
                            riser.Branch.AutomaticDirection = AutomaticBranchDirectionKeys.Rise
                        End If
                    End If
                End If
            Else
                If riser.Floor.Elevation > 0 Then
                    riser.Branch.AutomaticDirection = AutomaticBranchDirectionKeys.Rise
                Else
                    riser.Branch.AutomaticDirection = AutomaticBranchDirectionKeys.Descent
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Syncs vertical tubes with the IsTube state. A riser needing a tube gets one if missing. Its
    ''' length is the absolute elevation difference to the riser in its first incoming item, for
    ''' example floors at 3000 and 0 give 3000. Other risers lose their tube and get TubeKey 0.
    ''' </summary>
    Private Sub refreshRisersTube()
        For Each r As Riser In Me
            If r.IsTube Then
                If r.Tube Is Nothing Then
                    Dim t As Tube = Me._tubingSystem.VerticalTubes.Add()
                    r.TubeKey = t.Key
                End If
                If r.Floor IsNot Nothing AndAlso r.InItems(0) IsNot Nothing AndAlso TypeOf r.InItems(0) Is Riser AndAlso CType(r.InItems(0), Riser).Floor IsNot Nothing Then
                    r.Tube.Length = Math.Abs(r.Floor.Elevation - r.InItems(0).Floor.Elevation)
                End If
            Else
                If r.Tube IsNot Nothing Then Me._tubingSystem.VerticalTubes.Remove(r.Tube)
                r.TubeKey = 0
            End If
        Next
    End Sub

    ''' <summary>
    ''' Riser handling applies only when exactly one shape is moved and it is an image shape tagged
    ''' with a Riser. Any other selection returns Nothing and the move is ignored here.
    ''' </summary>
    Private Function checkShapeList(ByVal shapeList As SdoShapeList) As SdoImageShape
        Dim imgShape As SdoImageShape = Nothing
        If Not shapeList Is Nothing AndAlso shapeList.Count = 1 AndAlso TypeOf shapeList(0) Is SdoImageShape Then
            imgShape = CType(shapeList(0), SdoImageShape)
            If Not imgShape Is Nothing AndAlso TypeOf imgShape.Tag Is Riser Then
                Return imgShape
            End If
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Chooses the floors to check from the click position and the riser type. The riser's own
    ''' floor is always checked. The floor above is checked for a Top click on a non-Descent, or a
    ''' Middle click on a non-Descent. The floor below is checked for a Bottom click on a non-Rise,
    ''' or a Middle click on a non-Rise, in each case only when the link exists. The first occupied
    ''' floor shows a localized warning, sets Cancel and returns False. A shape that is not a known
    ''' riser returns True.
    ''' </summary>
    Private Function checkExistsShape(ByVal sender As Object, ByVal e As SdoOffsetCancelShapesEventArgs, ByVal clickPosition As RISER_CLICK_POSITION) As Boolean
        Dim aFloor As Boolean = True
        Dim upFlag As Boolean = False
        Dim downFlag As Boolean = False
        Dim searchPin As New SdoPoint
        Dim sriser As Riser = SearchRiserFromShape(e.ShapeList(0).Key)
        If sriser Is Nothing Then Return aFloor

        Select Case clickPosition
            Case RISER_CLICK_POSITION.Top
                If sriser.Type <> RISER_TYPE_ENUM.Descent AndAlso sriser.UpperFloorRiserKey <> 0 Then
                    upFlag = True
                End If
            Case RISER_CLICK_POSITION.Middle
                If sriser.Type = RISER_TYPE_ENUM.Rise Then
                    If sriser.UpperFloorRiserKey <> 0 Then
                        upFlag = True
                    End If
                ElseIf sriser.Type = RISER_TYPE_ENUM.Descent Then
                    If sriser.LowerFloorRiserKey <> 0 Then
                        downFlag = True
                    End If
                Else
                    If sriser.UpperFloorRiserKey <> 0 Then
                        upFlag = True
                    End If
                    If sriser.LowerFloorRiserKey <> 0 Then
                        downFlag = True
                    End If
                End If
            Case RISER_CLICK_POSITION.Bottom
                If sriser.Type <> RISER_TYPE_ENUM.Rise AndAlso sriser.LowerFloorRiserKey <> 0 Then
                    downFlag = True
                End If
        End Select
        ' The check uses the grid-snapped pin, which is where ShapeMoved will put the riser.
        searchPin = moveOffsetShape(sriser.Shape)

        Dim tFloor As Floor = Nothing
        For i As Integer = 0 To 2
            Select Case i
                Case 0
                    tFloor = sriser.Floor
                Case 1
                    If Not upFlag Then Continue For
                    tFloor = Me.Item(sriser.UpperFloorRiserKey).Floor
                Case 2
                    If Not downFlag Then Continue For
                    tFloor = Me.Item(sriser.LowerFloorRiserKey).Floor
            End Select
            aFloor = checkExistsShapeInFloor(searchPin, tFloor, sriser)
            If aFloor = False Then
                System.Windows.Forms.MessageBox.Show(MultiLanguageUtility.ResourceUtility.GetInstance.GetString("D0001M0162"), System.Windows.Forms.Application.ProductName, System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Warning)
                e.Cancel = True
                Exit For
            End If
        Next
        Return aFloor
    End Function

    ''' <summary>
    ''' Returns True when the point on checkFloor is free or holds a riser. When checkRiserDir is
    ''' given, a riser there counts as free only if neither it nor the requested direction is Middle
    ''' and the two differ. Example: asking for Rise with a Descent there gives True; Rise with a
    ''' Rise there, or anything involving Middle, gives False. The excluded riser's shape is passed
    ''' to the search so it does not hit itself.
    ''' </summary>
    Private Function checkExistsShapeInFloor(ByVal point As SdoPoint, ByVal checkFloor As Floor, Optional ByVal excludeRiser As Riser = Nothing, Optional ByVal checkRiserDir As RISER_TYPE_ENUM = RISER_TYPE_ENUM.Null) As Boolean
        Dim aFloor As Boolean = False
        If _tubingSystem.ActiveFloor Is checkFloor Then
            Dim hShape As SdoShape = SearchUnitShape(_tubingSystem.SdoPage, point, excludeRiser.Shape)
            If hShape Is Nothing Then
                aFloor = True
            Else
                If TypeOf hShape.Tag Is Riser Then
                    If checkRiserDir <> RISER_TYPE_ENUM.Null Then
                        Dim dRiser As Riser = CType(hShape.Tag, Riser)
                        If dRiser.Type <> checkRiserDir AndAlso dRiser.Type <> RISER_TYPE_ENUM.Middle AndAlso checkRiserDir <> RISER_TYPE_ENUM.Middle Then
                            aFloor = True
                        Else
                            aFloor = False
                        End If
                    Else
                        aFloor = True
                    End If
                Else
                    aFloor = False
                End If
            End If
        Else
            ' For another floor, the layer keys for 10 and 11 on the current floor are taken
            ' before the active floor changes. After the switch, the same conversion yields the
            ' checked floor's keys. The current floor's layers are hidden and the checked floor's
            ' shown so the search sees only that floor.
            Dim nowFloor As Floor = _tubingSystem.ActiveFloor
            Dim nowFCellKey As Integer = _tubingSystem.ConvertToActiveFloorLayerKey(10)
            Dim nowFSumKey As Integer = _tubingSystem.ConvertToActiveFloorLayerKey(11)
            _tubingSystem.ActiveFloor = checkFloor
            Try
                Dim aFCellKey As Integer = _tubingSystem.ConvertToActiveFloorLayerKey(10)
                Dim aFSumKey As Integer = _tubingSystem.ConvertToActiveFloorLayerKey(11)
                Dim nowVisibleFCell As Boolean = _tubingSystem.SdoPage.Layers(nowFCellKey).Visible
                Dim nowVisibleFSum As Boolean = _tubingSystem.SdoPage.Layers(nowFSumKey).Visible
                Dim aVisibleFCell As Boolean = _tubingSystem.SdoPage.Layers(aFCellKey).Visible
                Dim aVisibleFSum As Boolean = _tubingSystem.SdoPage.Layers(aFSumKey).Visible
                _tubingSystem.SdoPage.Layers(nowFCellKey).Visible = False
                _tubingSystem.SdoPage.Layers(nowFSumKey).Visible = False
                _tubingSystem.SdoPage.Layers(aFCellKey).Visible = True
                _tubingSystem.SdoPage.Layers(aFSumKey).Visible = True
                Try
                    Dim hShape As SdoShape = SearchUnitShape(_tubingSystem.SdoPage, point, excludeRiser.Shape)
                    If hShape Is Nothing Then
                        aFloor = True
                    Else
                        If TypeOf hShape.Tag Is Riser Then
                            If checkRiserDir <> RISER_TYPE_ENUM.Null Then
                                Dim dRiser As Riser = CType(hShape.Tag, Riser)
                                If dRiser.Type <> checkRiserDir AndAlso dRiser.Type <> RISER_TYPE_ENUM.Middle AndAlso checkRiserDir <> RISER_TYPE_ENUM.Middle Then
                                    aFloor = True
                                Else
                                    aFloor = False
                                End If
                            Else
                                aFloor = True
                            End If
                        Else
                            aFloor = False
                        End If
                    End If
                Finally
                    _tubingSystem.SdoPage.Layers(nowFCellKey).Visible = nowVisibleFCell
                    _tubingSystem.SdoPage.Layers(nowFSumKey).Visible = nowVisibleFSum
                    _tubingSystem.SdoPage.Layers(aFCellKey).Visible = aVisibleFCell
                    _tubingSystem.SdoPage.Layers(aFSumKey).Visible = aVisibleFSum
                End Try
            Finally
                _tubingSystem.ActiveFloor = nowFloor
            End Try
        End If
        Return aFloor
    End Function

    ''' <summary>
    ''' Codes returned by the detailed floor check. The numeric order matters: deflagRisersMulti
    ''' tests `&gt;= Possible` to mean free or riser, and stores these values as integers in
    ''' _floorParam.
    ''' </summary>
    Public Enum disposeCondition
        ExistShape = 0
        Possible = 1
        ExistRiser = 2
    End Enum
    ''' <summary>
    ''' Three-way form of the floor check, with no riser excluded. It uses the same floor and layer
    ''' switching, and both are restored in Finally. checkFloorKey must exist in the system's
    ''' floors.
    ''' </summary>
    Public Function checkExistsShapeInFloorDetail(ByVal point As SdoPoint, ByVal checkFloorKey As Integer) As disposeCondition
        Dim result As disposeCondition = disposeCondition.Possible
        Dim checkFloor As Floor = _tubingSystem.Floors.Item(checkFloorKey)
        If _tubingSystem.ActiveFloor Is checkFloor Then
            Dim hShape As SdoShape = SearchUnitShape(_tubingSystem.SdoPage, point, Nothing)
            If hShape Is Nothing Then
                result = disposeCondition.Possible
            Else
                If TypeOf hShape.Tag Is Riser Then
                    result = disposeCondition.ExistRiser
                Else
                    result = disposeCondition.ExistShape
                End If
            End If
        Else
            Dim nowFloor As Floor = _tubingSystem.ActiveFloor
            Dim nowFCellKey As Integer = _tubingSystem.ConvertToActiveFloorLayerKey(10)
            Dim nowFSumKey As Integer = _tubingSystem.ConvertToActiveFloorLayerKey(11)
            _tubingSystem.ActiveFloor = checkFloor
            Try
                Dim aFCellKey As Integer = _tubingSystem.ConvertToActiveFloorLayerKey(10)
                Dim aFSumKey As Integer = _tubingSystem.ConvertToActiveFloorLayerKey(11)
                Dim nowVisibleFCell As Boolean = _tubingSystem.SdoPage.Layers(nowFCellKey).Visible
                Dim nowVisibleFSum As Boolean = _tubingSystem.SdoPage.Layers(nowFSumKey).Visible
                Dim aVisibleFCell As Boolean = _tubingSystem.SdoPage.Layers(aFCellKey).Visible
                Dim aVisibleFSum As Boolean = _tubingSystem.SdoPage.Layers(aFSumKey).Visible
                _tubingSystem.SdoPage.Layers(nowFCellKey).Visible = False
                _tubingSystem.SdoPage.Layers(nowFSumKey).Visible = False
                _tubingSystem.SdoPage.Layers(aFCellKey).Visible = True
                _tubingSystem.SdoPage.Layers(aFSumKey).Visible = True
                Try
                    Dim hShape As SdoShape = SearchUnitShape(_tubingSystem.SdoPage, point, Nothing)
                    If hShape Is Nothing Then
                        result = disposeCondition.Possible
                    Else
                        If TypeOf hShape.Tag Is Riser Then
                            result = disposeCondition.ExistRiser
                        Else
                            result = disposeCondition.ExistShape
                        End If
                    End If
                Finally
                    _tubingSystem.SdoPage.Layers(nowFCellKey).Visible = nowVisibleFCell
                    _tubingSystem.SdoPage.Layers(nowFSumKey).Visible = nowVisibleFSum
                    _tubingSystem.SdoPage.Layers(aFCellKey).Visible = aVisibleFCell
                    _tubingSystem.SdoPage.Layers(aFSumKey).Visible = aVisibleFSum
                End Try
            Finally
                _tubingSystem.ActiveFloor = nowFloor
            End Try
        End If
        Return result
    End Function
    ''' <summary>
    ''' Returns the riser whose shape is hit at the point on the given floor, or Nothing, switching
    ''' floor and layers as the other checks do.
    ''' </summary>
    Public Function getExistsShapeToRiserInFloor(ByVal point As SdoPoint, ByVal checkFloorKey As Integer) As Riser
        Dim checkFloor As Floor = _tubingSystem.Floors.Item(checkFloorKey)
        Dim result As Riser = Nothing
        If _tubingSystem.ActiveFloor Is checkFloor Then
            Dim hShape As SdoShape = SearchUnitShape(_tubingSystem.SdoPage, point, Nothing)
            If hShape IsNot Nothing AndAlso TypeOf hShape.Tag Is Riser Then
                result = TryCast(hShape.Tag, Riser)
            End If
        Else
            Dim nowFloor As Floor = _tubingSystem.ActiveFloor
            Dim nowFCellKey As Integer = _tubingSystem.ConvertToActiveFloorLayerKey(10)
            Dim nowFSumKey As Integer = _tubingSystem.ConvertToActiveFloorLayerKey(11)
            _tubingSystem.ActiveFloor = checkFloor
            Try
                Dim aFCellKey As Integer = _tubingSystem.ConvertToActiveFloorLayerKey(10)
                Dim aFSumKey As Integer = _tubingSystem.ConvertToActiveFloorLayerKey(11)
                Dim nowVisibleFCell As Boolean = _tubingSystem.SdoPage.Layers(nowFCellKey).Visible
                Dim nowVisibleFSum As Boolean = _tubingSystem.SdoPage.Layers(nowFSumKey).Visible
                Dim aVisibleFCell As Boolean = _tubingSystem.SdoPage.Layers(aFCellKey).Visible
                Dim aVisibleFSum As Boolean = _tubingSystem.SdoPage.Layers(aFSumKey).Visible
                _tubingSystem.SdoPage.Layers(nowFCellKey).Visible = False
                _tubingSystem.SdoPage.Layers(nowFSumKey).Visible = False
                _tubingSystem.SdoPage.Layers(aFCellKey).Visible = True
                _tubingSystem.SdoPage.Layers(aFSumKey).Visible = True
                Try
                    Dim hShape As SdoShape = SearchUnitShape(_tubingSystem.SdoPage, point, Nothing)
                    If hShape IsNot Nothing AndAlso TypeOf hShape.Tag Is Riser Then
                        result = TryCast(hShape.Tag, Riser)
                    End If
                Finally
                    _tubingSystem.SdoPage.Layers(nowFCellKey).Visible = nowVisibleFCell
                    _tubingSystem.SdoPage.Layers(nowFSumKey).Visible = nowVisibleFSum
                    _tubingSystem.SdoPage.Layers(aFCellKey).Visible = aVisibleFCell
                    _tubingSystem.SdoPage.Layers(aFSumKey).Visible = aVisibleFSum
                End Try
            Finally
                _tubingSystem.ActiveFloor = nowFloor
            End Try
        End If
        Return result
    End Function

    ''' <summary>
    ''' Hit test that keeps only SdoShapeTypes.領域 shapes on layers whose key modulo 1000 is 10 or
    ''' 11. Rejected hits are passed back to Search to get the next candidate. A search that throws
    ''' counts as no hit. For a Building floor structure, a layer-11 riser hit counts only when it
    ''' is not riserShape itself and stands on riserShape's floor. Layer-10 hits, and layer-11 hits
    ''' that are not risers or come with no riserShape, always count.
    ''' </summary>
    Private Function SearchUnitShape(ByVal page As SdoPage, ByVal searchPt As SdoPoint, ByVal riserShape As SdoShape, Optional ByVal permitted As Double = 1) As SdoShape
        Dim shp As SdoShape = Nothing
        Try
            shp = page.Shapes.Search(searchPt, riserShape, permitted)
        Catch ex As Exception
        End Try
        If _tubingSystem.FloorStructure = FloorStructureKey.Building Then
            Do Until shp Is Nothing
                Dim layer = shp.LayerKey Mod 1000
                If layer = 10 AndAlso shp.ShapeType = SdoShapeTypes.領域 Then Exit Do
                If layer = 11 AndAlso shp.ShapeType = SdoShapeTypes.領域 Then
                    If TypeOf shp.Tag Is Riser AndAlso riserShape IsNot Nothing Then
                        Dim rSS As Riser = CType(riserShape.Tag, Riser)
                        Dim rSH As Riser = CType(shp.Tag, Riser)
                        If shp.Key <> riserShape.Key AndAlso rSS.FloorKey = rSH.FloorKey Then
                            Exit Do
                        End If
                    Else
                        Exit Do
                    End If
                End If
                Try
                    shp = page.Shapes.Search(searchPt, shp, permitted)
                Catch ex As Exception
                    shp = Nothing
                End Try
            Loop
        Else
            Do Until shp Is Nothing
                Dim layer = shp.LayerKey Mod 1000
                If (layer = 10 OrElse layer = 11) AndAlso shp.ShapeType = SdoShapeTypes.領域 Then

                    Exit Do
                End If
                Try
                    shp = page.Shapes.Search(searchPt, shp, permitted)
                Catch ex As Exception
                    shp = Nothing
                End Try
            Loop
        End If

        Return shp
    End Function

    Public Sub RefreshAllShapeImage()
        For Each r As Riser In Me
            r.RefreshShapeImage()
        Next
    End Sub


    ''' <summary>
    ''' Runs only when there are risers and the system has not cancelled its after-edit event. The
    ''' order matters: deflagRisersMulti may add or delete risers, so links are recomputed
    ''' afterwards from positions, and branch and tube sync run last over the final set.
    ''' </summary>
    Public Sub RefreshRisers()
        If Me.Any AndAlso Me._tubingSystem.AfterEditEventCancel = False Then

            deflagRisersMulti()
            refreshRisersNextFloorKey()
            refreshRisersBrunch()
            refreshRisersTube()
        End If
    End Sub

    ''' <summary>
    ''' Returns the centre of the 200-unit block containing the point, for example 450 gives 500.
    ''' </summary>
    Public Function GetSdoPointBlockCenter(ByVal sdoPoint As SdoPoint) As SdoPoint
        Return moveOffsetShapeBlock(sdoPoint)
    End Function

    ''' <summary>
    ''' True when any riser holds this branch key; False for an empty collection.
    ''' </summary>
    Public Function IsHitBranch(ByVal branchKey As Integer) As Boolean
        If Not Me.Any Then Return False
        Return Me.Where(Function(row) row.BranchKey = branchKey).Any
    End Function

    Public Function IsHitTube(ByVal tubeKey As Integer) As Boolean
        If Not Me.Any Then Return False
        Return Me.Where(Function(row) row.TubeKey = tubeKey).Any
    End Function

    ''' <summary>
    ''' First riser, in collection order, that holds the branch key, or Nothing.
    ''' </summary>
    Public Function SearchRiserFromBranch(ByVal branchKey As Integer) As Riser
        If Not Me.Any Then Return Nothing
        If Me.Where(Function(row) row.BranchKey = branchKey).Any Then
            Return Me.Where(Function(row) row.BranchKey = branchKey).First
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' First riser, in collection order, that holds the tube key, or Nothing.
    ''' </summary>
    Public Function SearchRiserFromTube(ByVal tubeKey As Integer) As Riser
        If Not Me.Any Then Return Nothing
        If Me.Where(Function(row) row.TubeKey = tubeKey).Any Then
            Return Me.Where(Function(row) row.TubeKey = tubeKey).First
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Finds the riser that owns the given page shape key, or Nothing when no riser's shape has
    ''' that key.
    ''' </summary>
    Public Function SearchRiserFromShape(ByVal shapeKey As Integer) As Riser
        Dim backRiser As Riser = Nothing
        Dim riserQuery = From row In Me Where row.Shape.Key = shapeKey
        If riserQuery IsNot Nothing AndAlso riserQuery.Any Then
            backRiser = riserQuery.First
        End If
        Return backRiser
    End Function

    ''' <summary>
    ''' First riser on the floor whose shape rectangle contains the point, with edges inclusive. The
    ''' excluded riser is skipped so a dragged riser does not find itself.
    ''' </summary>
    Public Function SearchRiserFromFloorSdoPoint(ByVal floor As Floor, ByVal sdoPoint As SdoPoint, Optional ByVal excludeRiser As Riser = Nothing) As Riser
        Dim backRiser As Riser = Nothing
        Dim riserList As IEnumerable(Of Riser) = Nothing
        If excludeRiser Is Nothing Then
            riserList = From row In Me Where row.FloorKey = floor.Key AndAlso row.Shape.RectRegion.X1 <= sdoPoint.X AndAlso row.Shape.RectRegion.X2 >= sdoPoint.X AndAlso
                                                row.Shape.RectRegion.Y1 <= sdoPoint.Y AndAlso row.Shape.RectRegion.Y2 >= sdoPoint.Y
        Else
            riserList = From row In Me Where row.FloorKey = floor.Key AndAlso row.Shape.RectRegion.X1 <= sdoPoint.X AndAlso row.Shape.RectRegion.X2 >= sdoPoint.X AndAlso
                                                row.Shape.RectRegion.Y1 <= sdoPoint.Y AndAlso row.Shape.RectRegion.Y2 >= sdoPoint.Y AndAlso row.Key <> excludeRiser.Key
        End If
        If riserList IsNot Nothing AndAlso riserList.Any Then
            backRiser = riserList.First
        End If
        Return backRiser
    End Function

    ''' <summary>
    ''' Deferred query, so each enumeration reflects the collection at that moment.
    ''' </summary>
    Public Function GetFloorRiser(ByVal floorKey As Integer) As IEnumerable(Of Riser)
        Return From row In Me Where row.FloorKey = floorKey
    End Function

    ''' <summary>
    ''' Nothing for an empty collection, otherwise every riser on the highest elevation in use.
    ''' </summary>
    Public Function GetTopFloorRiser() As IEnumerable(Of Riser)
        If Not Me.Any Then Return Nothing
        Dim maxFloorElevation = Me.Max(Function(row) row.Floor.Elevation)
        Return From row In Me Where row.Floor.Elevation = maxFloorElevation
    End Function

    ''' <summary>
    ''' Nothing for an empty collection, otherwise every riser on the lowest elevation in use.
    ''' </summary>
    Public Function GetBottomFloorRiser() As IEnumerable(Of Riser)
        If Not Me.Any Then Return Nothing
        Dim minFloorElevation = Me.Min(Function(row) row.Floor.Elevation)
        Return From row In Me Where row.Floor.Elevation = minFloorElevation
    End Function

    ''' <summary>
    ''' Returns Nothing for a missing floor, a floor at elevation 0 or a floor without risers. Above
    ''' 0 it picks a non-Rise riser (highest Type value, then highest Key); below 0 it picks a
    ''' non-Descent riser (lowest Type value, then lowest Key).
    ''' </summary>
    Public Function GetRiserConnectOutdoorUnit(ByVal floorKey As Integer) As Riser
        If Not Me.Any Then Return Nothing
        Dim targetFloor As Floor = Nothing
        If _tubingSystem.Floors.Contains(floorKey) Then
            targetFloor = _tubingSystem.Floors.Item(floorKey)
        End If
        If targetFloor Is Nothing Then Return Nothing
        If targetFloor.Elevation = 0 Then Return Nothing
        Dim fr = GetFloorRiser(targetFloor.Key)
        If Not fr.Any Then Return Nothing
        If targetFloor.Elevation > 0 Then
            Return fr.Where(Function(row) row.Type <> RISER_TYPE_ENUM.Rise).OrderByDescending(Function(row) row.Type).ThenByDescending(Function(row) row.Key).FirstOrDefault
        Else
            Return fr.Where(Function(row) row.Type <> RISER_TYPE_ENUM.Descent).OrderBy(Function(row) row.Type).ThenBy(Function(row) row.Key).FirstOrDefault
        End If
    End Function

    ''' <summary>
    ''' Result codes for getDeleteRisersCondition. LineFlag is added to one of the per-floor codes,
    ''' so sums such as 8 + 5 = 13 are returned as Integer.
    ''' </summary>
    Public Enum deleteCondition
        None = 0
        UpFlag = 1
        DownFlag = 2
        MiddleFlag = 3
        AllFlag = 4
        UpAll = 5
        DownAll = 6
        MiddleAll = 7
        LineFlag = 8
    End Enum
    ''' <summary>
    ''' The first part sets LineFlag when every floor, taken by elevation, has a riser at this
    ''' riser's pin. On each floor only the first riser at that pin is looked at. Below the top
    ''' floor it must be a Rise or Middle, while on the top floor any type counts. The second part
    ''' counts risers on this riser's floor: up for Rise and Middle, down for Descent and Middle.
    ''' Example: this riser is a Middle beside one Rise, giving up 2 and down 1, so UpFlag is added,
    ''' or 9 in total with LineFlag.
    ''' </summary>
    Public Function getDeleteRisersCondition(ByVal riserKey As Integer) As Integer
        Dim backCondition As Integer = 0
        Dim thisRiser As Riser = Me.Item(riserKey)
        Dim lineFlag As Boolean = True
        Dim sortedFloors = From row In _tubingSystem.Floors Order By row.Elevation
        For Each aFloor In sortedFloors
            Dim floorRisers = GetFloorRiser(aFloor.Key)
            Dim tubeOnFloor As Boolean = False
            For Each aRiser In floorRisers
                Dim thisPin = thisRiser.Shape.Pin
                If thisPin.Equals(aRiser.Shape.Pin) Then
                    If aFloor.Key = sortedFloors.Last.Key Then
                        tubeOnFloor = True
                        Exit For
                    ElseIf aRiser.Type = RISER_TYPE_ENUM.Rise OrElse aRiser.Type = RISER_TYPE_ENUM.Middle Then
                        tubeOnFloor = True
                        Exit For
                    End If
                    Exit For
                End If
            Next
            If tubeOnFloor = False Then
                lineFlag = False
                Exit For
            End If
        Next
        If lineFlag Then
            backCondition = deleteCondition.LineFlag
        End If

        For Each aFloor In From row In _tubingSystem.Floors Order By row.Elevation
            Dim floorRisers = GetFloorRiser(aFloor.Key)
            For Each aRiser In floorRisers
                If aRiser.Key = riserKey Then
                    Dim upCount As Integer = 0
                    Dim dnCount As Integer = 0
                    For Each fRs In floorRisers
                        If fRs.Type = RISER_TYPE_ENUM.Rise Then
                            upCount += 1
                        ElseIf fRs.Type = RISER_TYPE_ENUM.Descent Then
                            dnCount += 1
                        Else
                            upCount += 1
                            dnCount += 1
                        End If
                    Next
                    If aRiser.Type = RISER_TYPE_ENUM.Rise Then
                        If upCount >= 2 Then
                            backCondition += deleteCondition.UpAll
                        End If
                    ElseIf aRiser.Type = RISER_TYPE_ENUM.Descent Then
                        If dnCount >= 2 Then
                            backCondition += deleteCondition.DownAll
                        End If
                    Else
                        If upCount >= 2 AndAlso dnCount >= 2 Then
                            backCondition += deleteCondition.MiddleAll
                        Else
                            If upCount >= 2 Then
                                backCondition += deleteCondition.UpFlag
                            ElseIf dnCount >= 2 Then
                                backCondition += deleteCondition.DownFlag
                            End If
                        End If
                    End If
                    Return backCondition
                End If
            Next
        Next
        Return backCondition
    End Function

    ''' <summary>
    ''' Adds a riser of the given type to a floor. Types other than Rise, Descent and Middle return
    ''' False. A template image is built in a throwaway collection and tagged with the matching
    ''' accessory (UpwardRiser, DownwardRiser or ThroughRiser), then copied onto the page. The
    ''' top-level copy, whose ParentShapeKey is -1, becomes the new riser's shape: it is tagged with
    ''' the riser, pinned at pos and moved to that floor's layer derived from 11.
    ''' </summary>
    Public Function AddShapeAccessory(ByVal type As RISER_TYPE_ENUM, ByVal pos As System.Drawing.Point, ByVal floorKey As Integer) As Boolean
        If type <> RISER_TYPE_ENUM.Rise AndAlso type <> RISER_TYPE_ENUM.Descent AndAlso type <> RISER_TYPE_ENUM.Middle Then Return False

        Dim newRiser As Riser = Me.Add
        Dim accPartsName As GlobalModule.AccessoriesEnum = GlobalModule.AccessoriesEnum.ThroughRiser
        If type = RISER_TYPE_ENUM.Rise Then
            accPartsName = GlobalModule.AccessoriesEnum.UpwardRiser
        ElseIf type = RISER_TYPE_ENUM.Descent Then
            accPartsName = GlobalModule.AccessoriesEnum.DownwardRiser
        End If
        Dim dummyShapeList As New SdoShapeCollection(Nothing)
        CType(Me._tubingSystem.SpgAddSdoImageShape(dummyShapeList, New SdoPoint(0, 0), "riser_rise", ObjectTypeKeys.立ち管, GlobalModule.ReservedLayerKeys.Unit, False), SdoShape).Tag = accPartsName
        Me._tubingSystem.SdoPage.ActiveLayerKey = 11
        Dim addShapes As New SdoShapeList
        For Each s As SdoShape In dummyShapeList
            addShapes.Add(s)
        Next
        Dim addLayers As List(Of SdoLayer) = Nothing
        Dim newShapeList As SdoShapeList = Me._tubingSystem.SdoPage.Shapes.AddShapesCopy(addShapes, Nothing, addLayers)
        For Each shp As SdoShape In newShapeList
            If shp.ParentShapeKey = -1 Then
                Dim imgShape As SdoImageShape = CType(shp, SdoImageShape)
                With imgShape
                    .Tag = newRiser
                    .Pin = New SdoPoint(pos.X, pos.Y)
                    .LayerKey = Me._tubingSystem.ConvertToFloorLayerKey(11, floorKey)
                    .Refresh()
                End With
                newRiser.Shape = imgShape
                newRiser.FloorKey = floorKey
                newRiser.Type = type
            End If
        Next

        Return True
    End Function

    ''' <summary>
    ''' Classifies a mouse position on a riser shape. dx is half the width and dy a third of the
    ''' height. A point within dy of Y2 and in the half towards X2 is Top unless the riser is a
    ''' Descent; within dy of Y1 and in the half towards X1 is Bottom unless it is a Rise; anything
    ''' else is Middle. Example: a 26 by 38 shape from (0,0) gives dx 13 and dy 13, so (20,30) is
    ''' Top and (5,5) is Bottom.
    ''' </summary>
    Public Function GetPointRegion(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) As RISER_CLICK_POSITION
        Dim dev As SdoDevice = Me._tubingSystem.SdoPage.ScreenDevice
        Dim blankWorld As SdoPoint = dev.GetWorldPoint(New System.Drawing.Point(e.X, e.Y))
        Dim res As SdoShape = Me._tubingSystem.SearchSdoShapeEx(Me._tubingSystem.SdoPage, blankWorld, GlobalModule.ReservedLayerKeys.None, SdoShapeTypes.領域, Nothing, 1)

        If res IsNot Nothing AndAlso TypeOf res.Tag Is Riser Then
            Dim aRiser As Riser = CType(res.Tag, Riser)
            Dim dx As Integer = CInt((res.RectRegion.X2 - res.RectRegion.X1) / 2)
            Dim dy As Integer = CInt((res.RectRegion.Y2 - res.RectRegion.Y1) / 3)
            If res.RectRegion.Y2 - dy <= blankWorld.Y AndAlso res.RectRegion.X2 - dx <= blankWorld.X Then
                If aRiser.Type <> RISER_TYPE_ENUM.Descent Then Return RISER_CLICK_POSITION.Top
            ElseIf res.RectRegion.Y1 + dy >= blankWorld.Y AndAlso res.RectRegion.X1 + dx >= blankWorld.X Then
                If aRiser.Type <> RISER_TYPE_ENUM.Rise Then Return RISER_CLICK_POSITION.Bottom
            End If
        End If
        Return RISER_CLICK_POSITION.Middle
    End Function

    ''' <summary>
    ''' Pre-move check: an empty collection or a selection that is not a single riser is left alone.
    ''' checkExistsShape has already shown the warning when it cancels.
    ''' </summary>
    Public Sub ShapeMoving(ByVal sender As Object, ByVal e As SdoOffsetCancelShapesEventArgs, ByVal clickPosition As RISER_CLICK_POSITION, ByVal beforePin As SdoPoint)
        If Not Me.Any Then Exit Sub
        If checkShapeList(e.ShapeList) Is Nothing Then Exit Sub

        If Not checkExistsShape(sender, e, clickPosition) Then
            e.Cancel = True
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' Applies a finished drag. The drop riser is another riser on the same floor whose rectangle
    ''' contains the dragged pin. afterPin is the grid-snapped position. The return value is 1 when
    ''' two risers were joined, -1 when the dragged riser was split, and 0 otherwise.
    ''' </summary>
    Public Function ShapeMoved(ByVal sender As Object, ByVal e As SdoShapesEventArgs, ByVal clickPosition As RISER_CLICK_POSITION, ByVal beforePin As SdoPoint) As Integer
        Dim result As Integer = 0
        If Not Me.Any Then Return result
        Dim imgShape As SdoImageShape = checkShapeList(e.ShapeList)
        If imgShape Is Nothing Then Return result

        Dim dragRiser As Riser = CType(imgShape.Tag, Riser)
        Dim dropRiser As Riser = SearchRiserFromFloorSdoPoint(dragRiser.Floor, dragRiser.Shape.Pin, dragRiser)
        Dim afterPin As SdoPoint = moveOffsetShape(dragRiser.Shape)
        Dim middleFlag As Boolean = False
        ' middleFlag covers a Middle riser dragged by its top or bottom onto an empty spot. Middle
        ' neighbours above and below are then split first, with both parts at beforePin, so the
        ' dragged riser can be split without pulling the rest of the column along.
        If dropRiser Is Nothing AndAlso dragRiser.Type = RISER_TYPE_ENUM.Middle AndAlso clickPosition <> RISER_CLICK_POSITION.Middle Then
            middleFlag = True
        End If

        If middleFlag Then
            If dragRiser.UpperFloorRiserKey > 0 Then
                If dragRiser.GetUpperRiser.Type = RISER_TYPE_ENUM.Middle Then
                    splitRiserObject(RISER_CLICK_POSITION.Bottom, beforePin, beforePin, dragRiser.GetUpperRiser, Nothing, e.UndoBuffer)
                End If
            End If
            If dragRiser.LowerFloorRiserKey > 0 Then
                If dragRiser.GetLowerRiser.Type = RISER_TYPE_ENUM.Middle Then
                    splitRiserObject(RISER_CLICK_POSITION.Top, beforePin, beforePin, dragRiser.GetLowerRiser, Nothing, e.UndoBuffer)
                End If
            End If
            If dropRiser IsNot Nothing Then
                joinRiserObject(dragRiser, dropRiser, e.UndoBuffer, beforePin)
                result = 1
            Else
                If dragRiser.Type = RISER_TYPE_ENUM.Middle AndAlso clickPosition <> RISER_CLICK_POSITION.Middle Then
                    splitRiserObject(clickPosition, beforePin, afterPin, dragRiser, dropRiser, e.UndoBuffer)
                    result = -1
                End If
            End If
            dragRiser = dropRiser
            dropRiser = Nothing
            updateRelationRiser(clickPosition, beforePin, afterPin, dragRiser, dropRiser, e.UndoBuffer)

        Else
            ' Neighbours are realigned before the join or split, while dragRiser still holds the
            ' links that lead to them.
            updateRelationRiser(clickPosition, beforePin, afterPin, dragRiser, dropRiser, e.UndoBuffer)

            If dropRiser IsNot Nothing Then
                joinRiserObject(dragRiser, dropRiser, e.UndoBuffer, beforePin)
                result = 1
            Else
                If dragRiser.Type = RISER_TYPE_ENUM.Middle AndAlso clickPosition <> RISER_CLICK_POSITION.Middle Then
                    splitRiserObject(clickPosition, beforePin, afterPin, dragRiser, dropRiser, e.UndoBuffer)
                    result = -1
                End If
            End If
        End If
        _tubingSystem.SdoPage.Draw()
        Return result
    End Function

    Public Sub RemoveRiser(ByVal riser As Riser)
        removeRiserObject(riser, Nothing)
    End Sub

    Public Sub RemoveRiser(ByVal riser As Riser, ByRef undoBuffer As SdoUndoBuffer)
        removeRiserObject(riser, undoBuffer)
    End Sub

    ''' <summary>
    ''' Keys are copied first because removeRiserObject removes items from this collection, which
    ''' cannot be changed while it is being enumerated. Contains skips keys that are already gone.
    ''' </summary>
    Public Sub RemoveRiserAll()
        Dim riserKeys As New List(Of Integer)
        riserKeys.Clear()
        For Each riserItem As Riser In Me
            riserKeys.Add(riserItem.Key)
        Next

        For index As Integer = 0 To riserKeys.Count - 1
            If Me.Contains(riserKeys(index)) Then
                Dim targetRiser As Riser = Me(riserKeys(index))
                removeRiserObject(targetRiser, Nothing)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Takes a riser out of its chain and clears both of its link keys. The old keys are saved
    ''' first, because the upper pass clears the riser's upper key before the lower pass needs it.
    ''' With join, the upper and lower neighbours are linked to each other: for a chain A-B-C with B
    ''' removed, A and C point at each other and are retyped by whether they have further links.
    ''' Without join, each neighbour is cut loose; one that still continues becomes Rise above or
    ''' Descent below, otherwise it is deleted when remove is True.
    ''' </summary>
    Public Sub UnlinkRiser(ByRef riser As Riser, Optional ByVal join As Boolean = True, Optional ByVal remove As Boolean = True)
        If riser IsNot Nothing Then
            Dim rUpKey As Integer = riser.UpperFloorRiserKey
            Dim rDownKey As Integer = riser.LowerFloorRiserKey
            If riser.UpperFloorRiserKey <> 0 Then
                If Me.Contains(riser.UpperFloorRiserKey) Then
                    Dim upperRiser As Riser = Me(riser.UpperFloorRiserKey)
                    If join Then
                        riser.UpperFloorRiserKey = 0
                        If rDownKey <> 0 Then
                            Dim downRiser As Riser = Me.Item(rDownKey)
                            upperRiser.LowerFloorRiserKey = downRiser.Key
                            downRiser.UpperFloorRiserKey = upperRiser.Key
                            If upperRiser.UpperFloorRiserKey <> 0 Then
                                upperRiser.Type = RISER_TYPE_ENUM.Middle
                            Else
                                upperRiser.Type = RISER_TYPE_ENUM.Descent
                            End If
                        Else
                            upperRiser.Type = RISER_TYPE_ENUM.Rise
                            upperRiser.LowerFloorRiserKey = 0
                        End If
                    Else
                        riser.UpperFloorRiserKey = 0
                        upperRiser.LowerFloorRiserKey = 0
                        If upperRiser.UpperFloorRiserKey <> 0 Then
                            upperRiser.Type = RISER_TYPE_ENUM.Rise
                        Else
                            If remove Then
                                removeRiserObject(upperRiser, Nothing)
                            End If
                        End If
                    End If
                Else
                    riser.UpperFloorRiserKey = 0
                End If
            End If
            If riser.LowerFloorRiserKey <> 0 Then
                If Me.Contains(riser.LowerFloorRiserKey) Then
                    Dim lowerRiser As Riser = Me(riser.LowerFloorRiserKey)
                    If join Then
                        riser.LowerFloorRiserKey = 0
                        If rUpKey <> 0 Then
                            Dim upperRiser As Riser = Me(rUpKey)
                            upperRiser.LowerFloorRiserKey = lowerRiser.Key
                            lowerRiser.UpperFloorRiserKey = upperRiser.Key
                            If lowerRiser.LowerFloorRiserKey <> 0 Then
                                lowerRiser.Type = RISER_TYPE_ENUM.Middle
                            Else
                                lowerRiser.Type = RISER_TYPE_ENUM.Rise
                            End If
                        Else
                            lowerRiser.Type = RISER_TYPE_ENUM.Descent
                            lowerRiser.UpperFloorRiserKey = 0
                        End If
                    Else
                        riser.LowerFloorRiserKey = 0
                        lowerRiser.UpperFloorRiserKey = 0
                        If lowerRiser.LowerFloorRiserKey <> 0 Then
                            lowerRiser.Type = RISER_TYPE_ENUM.Descent
                        Else
                            If remove Then
                                removeRiserObject(lowerRiser, Nothing)
                            End If
                        End If
                    End If
                Else
                    riser.LowerFloorRiserKey = 0
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Moves lostRiser's links onto receiveRiser on each side where the receiver has no link, or on
    ''' every side when override is set, and points the neighbour back at the receiver. leaveLink
    ''' keeps lostRiser's own keys. With movePosLost the linked neighbours move to lostRiser's pin;
    ''' otherwise the neighbour moves to the receiver's pin.
    ''' </summary>
    Public Sub RelinkRiser(ByRef receiveRiser As Riser, ByRef lostRiser As Riser, Optional ByVal movePosLost As Boolean = False, Optional ByVal override As Boolean = False, Optional ByVal leaveLink As Boolean = False)
        If receiveRiser IsNot Nothing AndAlso lostRiser IsNot Nothing Then
            If lostRiser.UpperFloorRiserKey <> 0 AndAlso Me.Contains(lostRiser.UpperFloorRiserKey) Then
                If receiveRiser.UpperFloorRiserKey = 0 OrElse [override] Then
                    receiveRiser.UpperFloorRiserKey = lostRiser.UpperFloorRiserKey
                    If leaveLink = False Then lostRiser.UpperFloorRiserKey = 0
                    receiveRiser.GetUpperRiser.LowerFloorRiserKey = receiveRiser.Key
                    If movePosLost Then
                        receiveRiser.GetUpperRiser.Shape.Pin = lostRiser.Shape.Pin
                        If receiveRiser.LowerFloorRiserKey <> 0 AndAlso Me.Contains(receiveRiser.LowerFloorRiserKey) Then
                            receiveRiser.GetLowerRiser.Shape.Pin = lostRiser.Shape.Pin
                        End If
                    Else
                        receiveRiser.GetUpperRiser.Shape.Pin = receiveRiser.Shape.Pin
                    End If
                End If
            End If

            If lostRiser.LowerFloorRiserKey <> 0 AndAlso Me.Contains(lostRiser.LowerFloorRiserKey) Then
                If receiveRiser.LowerFloorRiserKey = 0 OrElse [override] Then
                    receiveRiser.LowerFloorRiserKey = lostRiser.LowerFloorRiserKey
                    If leaveLink = False Then lostRiser.LowerFloorRiserKey = 0
                    receiveRiser.GetLowerRiser.UpperFloorRiserKey = receiveRiser.Key
                    If movePosLost Then
                        receiveRiser.GetLowerRiser.Shape.Pin = lostRiser.Shape.Pin
                        If receiveRiser.UpperFloorRiserKey <> 0 AndAlso Me.Contains(receiveRiser.UpperFloorRiserKey) Then
                            receiveRiser.GetUpperRiser.Shape.Pin = lostRiser.Shape.Pin
                        End If
                    Else
                        receiveRiser.GetLowerRiser.Shape.Pin = receiveRiser.Shape.Pin
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Each riser's shape reference is cleared before the riser is disposed. The loop is skipped
    ''' once the collection reports itself disposed.
    ''' </summary>
    Public Sub DisposeItems()
        If Not disposed Then
            For Each r As Riser In items
                r.Shape = Nothing
                r.Dispose()
            Next
        End If
    End Sub

    ''' <summary>
    ''' Creates a riser bound to this collection under the given key.
    ''' </summary>
    Protected Overrides Function CreateItem(ByVal key As Integer) As Object
        Return New Riser(Me, key)
    End Function

    ''' <summary>
    ''' Snapshot of one riser for the column regrouping: its key, its floor position in elevation
    ''' order, and its type.
    ''' </summary>
    Public Class RiserParam
        Public _key As Integer
        Public _floorIndex As Integer
        Public _type As RISER_TYPE_ENUM

        Public Sub New(ByVal riserKey As Integer, ByVal floorIndex As Integer, ByVal riserType As RISER_TYPE_ENUM)
            _key = riserKey
            _floorIndex = floorIndex
            _type = riserType
        End Sub
    End Class

    ''' <summary>
    ''' One column of risers sharing a pin. _riserList holds its members, _combineList the members
    ''' to delete, _floorParam per-floor disposeCondition codes, and _validPosFlag records whether
    ''' the column has become connected.
    ''' </summary>
    Public Class CheckRiserGroup
        Public _validPosFlag As Boolean = False
        Public _sdoPin As New System.Drawing.Point(0, 0)
        Public _riserList As New List(Of RiserParam)
        Public _combineList As New List(Of RiserParam)
        Public _floorParam() As Integer

        Public Enum linkCondition
            Overlap = 0
            Leave = 1
            Just = 2
        End Enum

        Public Sub New()
        End Sub

        Public Sub New(ByVal riser As Riser, ByVal floorIndex As Integer)
            SetPos(riser.Shape.Pin)
            _riserList.Add(New RiserParam(riser.Key, floorIndex, riser.Type))
        End Sub

        ''' <summary>
        ''' CInt rounds each coordinate to the nearest integer, with halves going to the even value,
        ''' so pins that differ only by fractions can share a group.
        ''' </summary>
        Public Sub SetPos(ByVal pos As SdoPoint)
            _sdoPin.X = CInt(pos.X)
            _sdoPin.Y = CInt(pos.Y)
        End Sub

        Public Function IsSamePos(ByVal pos As System.Drawing.Point) As Boolean
            If _sdoPin.X = pos.X AndAlso _sdoPin.Y = pos.Y Then
                Return True
            Else
                Return False
            End If
        End Function

        ''' <summary>
        ''' Compares floorIndex with the bounds gathered in minIndex and maxIndex. Between them
        ''' gives Overlap, exactly one below minIndex or one above maxIndex gives Just, and anything
        ''' else gives Leave.
        ''' </summary>
        Public Function IsLinkFloor(ByVal floorIndex As Integer) As linkCondition
            Dim minIndex As Integer = -1
            Dim maxIndex As Integer = -1
            For Each rp As RiserParam In _riserList
                If minIndex < 0 Then
                    minIndex = rp._floorIndex
                ElseIf minIndex > rp._floorIndex Then
                    minIndex = rp._floorIndex
                End If
                If maxIndex < 0 Then
                    maxIndex = rp._floorIndex
                ElseIf minIndex < rp._floorIndex Then
                    maxIndex = rp._floorIndex
                End If
            Next
            If minIndex <= floorIndex AndAlso floorIndex <= maxIndex Then
                Return linkCondition.Overlap
            ElseIf floorIndex = minIndex - 1 OrElse floorIndex = maxIndex + 1 Then
                Return linkCondition.Just
            Else
                Return linkCondition.Leave
            End If
        End Function
    End Class

End Class
