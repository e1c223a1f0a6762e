' Rebuilds the accessory markers on a tubing system's drawing page so that they match the current
' tube layout. Branch images are added at tube ends where exactly three tubes meet, and removed
' where no such junction remains. PMV kit images and their room-name labels are all discarded,
' then placed again per floor on the tube beside each qualifying indoor unit. Ball valves, end
' caps and page breaks are checked against the tube under their pin and dropped when they no
' longer fit. All of this works on the shared _sdoPage shapes and the system's keyed collections,
' and most shape removals first clear the shape's undo entries with RemoveUndoBuffer.
Imports Belnedex.DrawingObjects
Imports Belnedex.DrawingObjects.SdoTools
Imports System.Drawing
Imports System.Math


Partial Public Class TubingSystem
    Inherits DocumentDataCountKeyObjectItemBase(Of TubingSystems, TubingSystem)

    ''' <summary>
    ''' Syncs branch markers with tube junctions on the active floor. It collects the existing
    ''' accessory-layer branches, then repeatedly scans tube ends for three-way junctions. Each
    ''' junction keeps the branch already there or gets a new one. Any collected branch whose pin
    ''' matched no junction is deleted at the end.
    ''' </summary>
    Public Sub RefreshBranchByFloor()
        ' One image is looked up once and shared by every branch shape added in this call.
        Dim img As Image = Document.ImageManager.GetImage("tc_branch_Right")
        Dim isAppend As Boolean = False
        ' Vertices that received a new branch image during this call, used to avoid placing two
        ' images at the same point.
        Dim list As New List(Of SdoPoint)
        ' Pins of existing branches that are candidates for deletion; a pin is taken out again
        ' once a live junction is found at it.
        Dim removeList As New List(Of SdoPoint)
        ' Keys of the branches whose pins were collected, added in the same order as removeList so
        ' both can be walked together at the end.
        Dim removeKey As New List(Of Integer)
        ' In a multi-floor building, plain branches that have lost their shape are dropped first;
        ' riser-linked, Triple and Tees_Top branches are left alone.
        If FloorStructure = GlobalModule.FloorStructureKey.Building AndAlso Me.Floors.Any Then
            removeKey.Clear()
            For Each branchItem In _branches
                If branchItem.IsWithRiser = True Then
                    Continue For
                End If
                If branchItem.Direction = GlobalModule.ManualBranchDirectionKeys.Triple Then
                    Continue For
                End If

                If branchItem.Direction = GlobalModule.ManualBranchDirectionKeys.Tees_Top Then
                    Continue For
                End If
                If branchItem.Shape Is Nothing Then
                    removeKey.Add(branchItem.Key)
                End If
            Next
            ' Keys are gathered first and removed after the loop, so the collection is not changed
            ' while it is being enumerated.
            For Each branchKey As Integer In removeKey
                _branches.Remove(branchKey)
            Next
        End If

        ' Only plain branches whose shape sits on the active floor's accessory layer become
        ' removal candidates; branches on other floors are never touched here.
        removeKey.Clear()
        For Each branchItem In _branches
            If branchItem.IsWithRiser = True Then
                Continue For
            End If
            If branchItem.Direction = GlobalModule.ManualBranchDirectionKeys.Triple Then
                Continue For
            End If
            If branchItem.Direction = GlobalModule.ManualBranchDirectionKeys.Tees_Top Then
                Continue For
            End If
            If branchItem.Shape.LayerKey <> ConvertToActiveFloorLayerKey(GlobalModule.ReservedLayerKeys.Accessories) Then
                Continue For
            End If

            removeList.Add(branchItem.Shape.Pin)
            removeKey.Add(branchItem.Key)
        Next

        ' Each pass adds at most one new branch and then starts over from the first tube; the loop
        ' ends after a full pass adds nothing.
        Do
            isAppend = False
            For Each parentTube In _sdoPage.Shapes.GetLayerShapeList(ConvertToActiveFloorLayerKey(GlobalModule.ReservedLayerKeys.RefrigerantTubing))
                If parentTube.LayerKey <> ConvertToActiveFloorLayerKey(GlobalModule.ReservedLayerKeys.RefrigerantTubing) Then
                    Continue For
                End If

                If Tube.IsTubeShape(parentTube) = False Then
                    Continue For
                End If
                If parentTube.Vertexes.Count <= 0 Then
                    Continue For
                End If

                ' Only the two end vertices of each tube are examined (index 0 is the first
                ' vertex, 1 the last), never the interior bends.
                For verIndex As Integer = 0 To 1
                    Dim newVertex As SdoPoint

                    ' Starts at 1 to count the parent tube itself, so the count is the number of
                    ' tubes ending at this vertex.
                    Dim connectCount As Integer = 1
                    If verIndex = 0 Then
                        newVertex = parentTube.Vertexes.Item(0)
                    Else
                        newVertex = parentTube.Vertexes.Item(parentTube.Vertexes.Count - 1)
                    End If

                    For Each subTube In _sdoPage.Shapes.GetLayerShapeList(ConvertToActiveFloorLayerKey(GlobalModule.ReservedLayerKeys.RefrigerantTubing))
                        If subTube.LayerKey <> ConvertToActiveFloorLayerKey(GlobalModule.ReservedLayerKeys.RefrigerantTubing) Then
                            Continue For
                        End If

                        If Tube.IsTubeShape(subTube) = False Then
                            Continue For
                        End If
                        If subTube Is parentTube Then
                            Continue For
                        End If
                        If subTube.Vertexes.Count <= 0 Then
                            Continue For
                        End If

                        Dim connectedVertex(1) As SdoPoint
                        ' A sub-tube counts once if either of its ends is identical to the vertex.
                        ' For example, A's end, B's start and C's end at one point give 1+1+1 = 3.
                        If newVertex.Identical(subTube.Vertexes.Item(0)) Then
                            connectCount += 1
                            connectedVertex(0) = subTube.Vertexes.Item(0)
                            connectedVertex(1) = subTube.Vertexes.Item(1)
                        ElseIf newVertex.Identical(subTube.Vertexes.Item(subTube.Vertexes.Count - 1)) Then
                            connectCount += 1
                            connectedVertex(0) = subTube.Vertexes.Item(subTube.Vertexes.Count - 1)
                            connectedVertex(1) = subTube.Vertexes.Item(subTube.Vertexes.Count - 2)
                        End If
                    Next

                    ' Only exactly three tubes make a junction. With two or four tubes the vertex
                    ' is skipped, and any existing branch there stays in removeList and is deleted
                    ' later.
                    If connectCount = 3 Then
                        ' A live junction exists at this point, so an existing branch pinned here
                        ' is kept.
                        removeList.Remove(newVertex)
                        ' The accessory layer's visibility is forced on around the search and
                        ' restored afterwards, so the user's layer setting is left as it was.
                        Dim isVisible As Boolean = _sdoPage.Shapes.Layers(ConvertToActiveFloorLayerKey(GlobalModule.ReservedLayerKeys.Accessories)).Visible
                        _sdoPage.Shapes.Layers(ConvertToActiveFloorLayerKey(GlobalModule.ReservedLayerKeys.Accessories)).Visible = True
                        ' Passing the previous hit as the start shape continues the search past
                        ' it. The loop stops on a branch-tagged image near the vertex, or a
                        ' riser-tagged image whose pin is exactly on the vertex. Otherwise it ends
                        ' with Nothing.
                        Dim shape = SearchSdoShapeEx(_sdoPage, newVertex, GlobalModule.ReservedLayerKeys.Accessories, SdoShapeTypes.イメージ, Nothing, 1)
                        Do While shape IsNot Nothing
                            If shape.ShapeType = SdoShapeTypes.イメージ Then
                                If TypeOf shape.Tag Is Branch Then
                                    Exit Do
                                ElseIf TypeOf shape.Tag Is Riser Then
                                    If shape.Pin.Identical(newVertex) Then
                                        Exit Do
                                    End If
                                End If
                            End If
                            shape = SearchSdoShapeEx(_sdoPage, newVertex, GlobalModule.ReservedLayerKeys.Accessories, SdoShapeTypes.イメージ, shape, 1)
                        Loop

                        _sdoPage.Shapes.Layers(ConvertToActiveFloorLayerKey(GlobalModule.ReservedLayerKeys.Accessories)).Visible = isVisible

                        ' Nothing means neither a branch nor a riser already marks this junction,
                        ' so a new branch image is needed.
                        If shape Is Nothing Then
                            If list.Contains(newVertex) Then
                                ' Continue For moves on to the tube's other end rather than adding
                                ' a duplicate image at a vertex already handled.
                                Continue For
                            End If
                            list.Add(newVertex)

                            ' The image is centred on the junction with a fixed 20 by 20 size.
                            Dim branchImg = _sdoPage.Shapes.AddImage(newVertex, img, ConvertToActiveFloorLayerKey(GlobalModule.ReservedLayerKeys.Accessories))
                            branchImg.PinType = SdoShapePinTypes.CenterMiddle
                            branchImg.Width = 20
                            branchImg.Height = 20
                            ' Each tube passing through the junction gets a connect point at its
                            ' vertex nearest the junction, so the image records every tube it
                            ' joins.
                            Dim linkTubes = From parentShape In _sdoPage.Shapes.GetLayerShapeList(ConvertToActiveFloorLayerKey(GlobalModule.ReservedLayerKeys.RefrigerantTubing)) Where Tube.IsTubeShape(parentShape, newVertex)
                            For Each parentShape As SdoShape In linkTubes
                                Dim cuttingIndex As Integer = parentShape.Vertexes.GetNearPointIndex(newVertex)
                                branchImg.FunctionPoints.Add(New SdoFunctionPoint(SdoFunctionPointTypes.ConnectPoint, parentShape.Vertexes.Item(cuttingIndex)))
                            Next
                            ' The image is locked in place and size because its position comes
                            ' from the tube geometry.
                            branchImg.MoveLocked = True
                            branchImg.SizeLocked = True
                            branchImg.Refresh()

                            ' The new Branch record and the image refer to each other through Tag
                            ' and Shape. The scanned tube is recorded as its inlet.
                            Dim addBranch As Branch = _branches.Add()
                            branchImg.Tag = addBranch
                            addBranch.InItems.Add(parentTube.Tag)
                            addBranch.Shape = branchImg
                            isAppend = True
                            ' Leaves the vertex loop. Because isAppend is set, the tube loop also
                            ' exits and the outer Do starts a fresh scan.
                            Exit For
                        End If
                    End If
                Next
                If isAppend = True Then
                    '再チェック
                    Exit For
                End If
            Next
        Loop While isAppend = True

        ' removeKey and removeList start in the same order, so the first key's branch is checked
        ' against the pins still awaiting deletion.
        Do While removeList.Any = True
            Dim parentBranch As Branch = _branches.Item(removeKey.First)
            ' The branch is deleted only if its pin was not taken out of removeList by a junction
            ' found during the scan.
            If Object.Equals(removeList.Contains(parentBranch.Shape.Pin), True) = True Then
                ' The first comment owned by the branch is deleted with it, and so is its text
                ' shape if that shape is still on the page.
                Dim ownerComments = From parentComment In _comments Where parentComment.OwnerObject Is parentBranch

                If ownerComments.Any Then
                    Dim parentComment As Comment = ownerComments.First
                    Dim parentText As SdoTextShape = parentComment.Shape
                    If parentText IsNot Nothing Then
                        If _sdoPage.Shapes.Contains(parentText) = True Then
                            RemoveUndoBuffer(_sdoPage, parentText.Key)
                            _sdoPage.Shapes.Remove(parentText, True)
                        End If
                    End If
                    _comments.Remove(parentComment)
                End If

                RemoveUndoBuffer(_sdoPage, parentBranch.Shape.Key)
                _sdoPage.Shapes.Remove(parentBranch.Shape, False)
                _branches.Remove(parentBranch)
                ' The pin is dropped from removeList after deletion, so the loop condition
                ' eventually fails.
                removeList.Remove(parentBranch.Shape.Pin)
            End If
            ' The key is always consumed, kept or not, so the next iteration examines the
            ' following candidate.
            removeKey.Remove(parentBranch.Key)
        Loop

    End Sub

    ''' <summary>
    ''' Clears all PMV kits and, when the region or unit type calls for them, places them again
    ''' floor by floor through RefreshPMVKitsByFloor.
    ''' </summary>
    Public Sub RefreshPMVKits()
        '分離サーキットの場合、PMV有りなら全ての室外機系統に配置
        '過去、全系統の1系統目にだけ配置していた
        For Each parentPMVKit In _pmvKits
            ' Every kit shape is removed. For a VRF system using R32 whose owner unit has
            ' PMVConnect set, flg is False, so the room label and the owner's room link survive.
            ' RefreshPMVKitsByFloor can then reuse that label.
            If parentPMVKit.Shape IsNot Nothing Then
                RemoveUndoBuffer(_sdoPage, parentPMVKit.Shape.Key)
                _sdoPage.Shapes.Remove(parentPMVKit.Shape, True)
                Dim flg As Boolean = True
                If Object.Equals(IsVRF, True) AndAlso SystemDivision IsNot Nothing Then
                    If SystemDivision.RefrigerantType = RefrigerantTypeKeys.R32 Then
                        'R32の場合PMVの移動は手動なので、削除しない
                        If parentPMVKit.OwnerIndoorUnit IsNot Nothing Then
                            If parentPMVKit.OwnerIndoorUnit.PMVConnect = True Then
                                flg = False
                            End If
                        End If
                    End If
                End If

                If flg = True Then
                    ' For the other kits, the room label, the owner's PMV room, the room comment
                    ' and the stored shape key are all reset.
                    If parentPMVKit.RoomNameShape IsNot Nothing Then
                        _sdoPage.Shapes.Remove(parentPMVKit.RoomNameShape, True)
                        parentPMVKit.RoomNameShape = Nothing
                    End If

                    If parentPMVKit.OwnerIndoorUnit IsNot Nothing Then
                        parentPMVKit.OwnerIndoorUnit.PMVRoom = Nothing

                        If parentPMVKit.OwnerIndoorUnit.PMVRoomNameText IsNot Nothing Then
                            _comments.Remove(parentPMVKit.OwnerIndoorUnit.PMVRoomNameText)
                            parentPMVKit.OwnerIndoorUnit.PMVRoomNameText = Nothing
                        End If
                        parentPMVKit.OwnerIndoorUnit.PMVRoomNameShapeKey = 0
                    End If
                End If
            End If
        Next
        ' After this point no kit from a previous refresh remains; kits exist only if they are
        ' rebuilt below.
        _pmvKits.Clear()

        Dim mini As Boolean = False

        ' Kits are placed when the document's second-region entry has PMVLess set to False.
        ' Without properties or a matching region entry, this test leaves mini False.
        If _ownerCollection IsNot Nothing AndAlso _ownerCollection.Document IsNot Nothing AndAlso _ownerCollection.Document.Properties IsNot Nothing Then
            Dim regionKey As GlobalModule.SecondRegionKeys = _ownerCollection.Document.Properties.SecondRegion

            If FixedDatas.Region_ModelEnums.ContainsKey(regionKey) Then
                If FixedDatas.Region_ModelEnums(regionKey).PMVLess = False Then
                    mini = True
                End If
            End If
        End If

        If mini = False Then
            ' The unit-type flag can switch placement on even when the region check did not.
            If Me.IsJPmini_1fan = True Then
                mini = True
            End If
        End If

        If mini = True Then
            ' A building with floors is handled one floor key at a time; any other layout uses
            ' floor key 0.
            If FloorStructure = GlobalModule.FloorStructureKey.Building AndAlso Me.Floors.Any Then
                For Each floorItem In Me.Floors
                    RefreshPMVKitsByFloor(floorItem.Key)
                Next
            Else
                RefreshPMVKitsByFloor(0)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Adds one PMV kit image per qualifying indoor unit whose shape sits on the equipment layer of
    ''' the given floor. It places the image along the unit's connect tube and attaches or refreshes
    ''' a red room-name label.
    ''' </summary>
    Private Sub RefreshPMVKitsByFloor(ByVal floorKey As Integer)
        '分離サーキットの場合、PMV有りなら全ての室外機系統に配置
        '過去、全系統の1系統目にだけ配置していた
        For Each parentIndoorUnit As IndoorUnit In _indoorUnits
            Dim indrUnit As FixedIndoorUnit = parentIndoorUnit.Master(False)
            If indrUnit IsNot Nothing Then
                ' A unit qualifies only if its master allows PMV for this system division, and
                ' either the user requested a PMV or the master makes it mandatory.
                If indrUnit.ConnectablePMV(SystemDivision) Then
                    'PmvConnect:PMV取り付け位置指定>SetPmvMenu
                    If parentIndoorUnit.PMVConnect = True OrElse indrUnit.MandatoryPMV = True Then
                        Dim connectTube As Tube = parentIndoorUnit.GetConnectTube

                        If connectTube IsNot Nothing Then
                            ' Units on other floors are skipped, so each call to this method only
                            ' places kits for its own floor.
                            If Object.Equals(parentIndoorUnit.Shape.LayerKey, ConvertToFloorLayerKey(GlobalModule.ReservedLayerKeys.Equipment, floorKey)) = True Then
                                Dim addPMVKit As PmvKit = _pmvKits.Add()
                                ' The system's kit series is used, with Series3 substituted for
                                ' None. A SpecificPMV value of 1, 4 or 3 on the master overrides
                                ' that choice; other values leave it unchanged.
                                Dim pmvSeries As GlobalModule.PmvSeriesKey = Me.PMVKitSeries
                                If pmvSeries = GlobalModule.PmvSeriesKey.None Then
                                    pmvSeries = GlobalModule.PmvSeriesKey.Series3
                                End If

                                Select Case parentIndoorUnit.Master(False).SpecificPMV
                                    Case 1
                                        pmvSeries = GlobalModule.PmvSeriesKey.Series3
                                    Case 4
                                        pmvSeries = GlobalModule.PmvSeriesKey.SeriesU
                                    Case 3
                                        pmvSeries = GlobalModule.PmvSeriesKey.Series1
                                End Select

                                ' From the visible kits of the chosen series, the one with the
                                ' smallest capacity becomes the kit's master.
                                Dim pmvKitList = From item In FixedDatas.PMVKits Where item.HideFlag = False Where item.SeriesKey = pmvSeries
                                Dim order = pmvKitList.OrderBy(Function(item) item.Capacity)
                                If order.Any Then
                                    addPMVKit.Master = order.First
                                    addPMVKit.OwnerIndoorUnit = parentIndoorUnit

                                    Dim tube1 = parentIndoorUnit.GetConnectTube()
                                    Dim pmvStartPin As SdoPoint = parentIndoorUnit.Shape.Pin
                                    Dim pmvDefPin As SdoPoint
                                    ' The reference point is the tube vertex next to the unit.
                                    ' That is the second vertex when the tube starts at the unit's
                                    ' pin, otherwise the second-to-last vertex.
                                    If tube1.Shape.Vertexes.Item(0).Identical(pmvStartPin) Then
                                        pmvDefPin = tube1.Shape.Vertexes.Item(1)
                                    Else
                                        pmvDefPin = tube1.Shape.Vertexes.Item(tube1.Shape.Vertexes.Count - 2)
                                    End If

                                    Dim dist As Double = GetPointDistance(pmvStartPin, pmvDefPin)
                                    ' The kit sits two thirds of the way toward that vertex,
                                    ' capped at 80. For example, a distance of 60 gives 40 and
                                    ' passes -20 to GetLineExtend, while 150 gives 100, capped to
                                    ' 80, and passes -70.
                                    Dim pmvDist As Double = dist * (2 / 3)
                                    If pmvDist > 80 Then
                                        pmvDist = 80
                                    End If
                                    pmvStartPin = GetLineExtend(pmvStartPin, pmvDefPin, -1 * dist + pmvDist)

                                    Dim img As Image = Me._ownerCollection.Document.ImageManager.GetImage("pmv_onsystem")
                                    ' The kit image is 7 by 7, centred on its pin, locked against
                                    ' moving, and tagged with the kit so the shape and the record
                                    ' point at each other.
                                    Dim shape = SpgAddSdoImageShape(Me._sdoPage.Shapes, pmvStartPin, New SdoSize(7, 7), img, ObjectTypeKeys.PMVキット, ConvertToFloorLayerKey(GlobalModule.ReservedLayerKeys.Accessories, floorKey), "")
                                    shape.MoveLocked = True
                                    shape.Tag = addPMVKit
                                    shape.PinType = SdoShapePinTypes.CenterMiddle
                                    addPMVKit.Shape = shape
                                    shape.Refresh()

                                    Dim roomNameText As SdoTextShape
                                    ' The null-conditional read gives Nothing when the unit has no
                                    ' PMV room.
                                    Dim roomName As String = parentIndoorUnit.PMVRoom?.RoomName
                                    ' With no room or an empty room name, any existing label and
                                    ' its comment are deleted and no label is shown.
                                    If parentIndoorUnit.PMVRoom Is Nothing OrElse String.IsNullOrEmpty(roomName) Then
                                        If parentIndoorUnit.PMVRoomNameText IsNot Nothing Then
                                            If parentIndoorUnit.PMVRoomNameText.Shape IsNot Nothing Then
                                                _sdoPage.Shapes.Remove(parentIndoorUnit.PMVRoomNameText.Shape, True)
                                            End If
                                            _comments.Remove(parentIndoorUnit.PMVRoomNameText)
                                            parentIndoorUnit.PMVRoomNameText = Nothing
                                        End If

                                    Else
                                        ' A label comment whose shape is missing or no longer on
                                        ' the page is dropped so that a new label is created below.
                                        If parentIndoorUnit.PMVRoomNameText IsNot Nothing Then
                                            If parentIndoorUnit.PMVRoomNameText.Shape Is Nothing OrElse Me._sdoPage.Shapes.Contains(parentIndoorUnit.PMVRoomNameText.Shape) = False Then
                                                _comments.Remove(parentIndoorUnit.PMVRoomNameText)
                                                parentIndoorUnit.PMVRoomNameText = Nothing
                                            End If
                                        End If

                                        ' A new label is created at the kit's pin as a
                                        ' JointsNumber comment owned by the new kit. The unit
                                        ' keeps that comment so later refreshes can reuse it.
                                        If parentIndoorUnit.PMVRoomNameText Is Nothing Then
                                            roomNameText = Me._sdoPage.Shapes.AddText(shape.Pin.X, shape.Pin.Y, roomName, ConvertToFloorLayerKey(GlobalModule.ReservedLayerKeys.Accessories, floorKey))

                                            Dim roomObj As Comment = _comments.Add()
                                            roomObj.Status = CommentStatusKeys.JointsNumber
                                            roomObj.Shape = roomNameText
                                            roomObj.InitialPoint = shape.Pin
                                            roomObj.OwnerObject = addPMVKit
                                            parentIndoorUnit.PMVRoomNameText = roomObj
                                            roomNameText.Tag = roomObj
                                            roomNameText.PinType = SdoShapePinTypes.CenterMiddle

                                            roomNameText.TextFontName = "Arial"
                                            roomNameText.TextFontHeight = 10
                                            roomNameText.TextColor = Color.Red
                                            roomNameText.TextFontStyle = FontStyle.Regular

                                            addPMVKit.RoomNameShape = roomNameText
                                            roomNameText.Refresh()

                                        Else
                                            ' An existing label is reused: its comment is moved to
                                            ' the new kit, and its text and style are rewritten to
                                            ' match a fresh label.
                                            roomNameText = parentIndoorUnit.PMVRoomNameText.Shape
                                            parentIndoorUnit.PMVRoomNameText.OwnerObject = addPMVKit

                                            roomNameText.Text = roomName
                                            roomNameText.TextFontName = "Arial"
                                            roomNameText.TextFontHeight = 10
                                            roomNameText.TextColor = Color.Red
                                            roomNameText.TextFontStyle = FontStyle.Regular

                                            addPMVKit.RoomNameShape = roomNameText
                                            roomNameText.Refresh()
                                        End If
                                    End If
                                Else
                                    ' When no visible kit of the chosen series exists, the kit is
                                    ' discarded. The unit's PMV request, elevation and length are
                                    ' also cleared, so only a mandatory PMV can bring it back on
                                    ' the next refresh.
                                    _pmvKits.Remove(addPMVKit)
                                    parentIndoorUnit.PMVConnect = False
                                    parentIndoorUnit.PMVElevation = 0D
                                    parentIndoorUnit.PMVtoIULength = 0D
                                End If
                            End If
                        End If
                    End If

                End If
            End If
        Next
    End Sub

    Public Sub RefreshRiser()
        Risers.RefreshRisers()
    End Sub

    ''' <summary>
    ''' Checks ball valves, end caps and page breaks on the active floor against the tube under each
    ''' pin, deleting those that no longer fit. It then sets each tube's ball-valve and page-break
    ''' flags from the items kept.
    ''' </summary>
    Public Sub RefreshPipingAccessories()
        Dim isRemoved As Boolean = False
        Dim idx As Integer

        idx = 0
        Dim listBall As New List(Of Tube)
        ' The index advances only when the item is kept or is on another floor. A removal shifts
        ' the later items down into the same index.
        Do While idx <= _ballValves.Count - 1
            isRemoved = False
            Dim valveItem As BallValve = _ballValves.ItemAt(idx)

            If valveItem.FloorKey <> Me.ActiveFloorKey Then
                idx += 1
                Continue Do
            End If

            ' A ball valve with no tubing-layer shape at its pin is deleted; otherwise it adopts
            ' that shape's tube as its owner.
            Dim shape1 As SdoShape = SearchSdoShapeEx(_sdoPage, valveItem.Shape.Pin, GlobalModule.ReservedLayerKeys.RefrigerantTubing, SdoShapeTypes.None, Nothing, 1)
            If shape1 Is Nothing Then
                RemoveUndoBuffer(_sdoPage, valveItem.Shape.Key)
                _sdoPage.Shapes.Remove(valveItem.Shape, True)
                _ballValves.Remove(valveItem)
                isRemoved = True

            Else
                valveItem.OwnerTube = shape1.Tag
                listBall.Add(valveItem.OwnerTube)
            End If

            If isRemoved = False Then
                idx += 1
            End If
        Loop

        idx = 0
        isRemoved = False
        Dim listCap As New List(Of Tube)
        Do While idx <= _endCaps.Count - 1
            Dim parentCap As EndCap = _endCaps.ItemAt(idx)
            isRemoved = False

            If parentCap.FloorKey <> Me.ActiveFloorKey Then
                idx += 1
                Continue Do
            End If

            Dim isOuter As Boolean = False
            ' A second search started after shape1 finds whether the cap's pin also touches
            ' another tube.
            Dim shape1 As SdoShape = SearchSdoShapeEx(_sdoPage, parentCap.Shape.Pin, GlobalModule.ReservedLayerKeys.RefrigerantTubing, SdoShapeTypes.None, Nothing, 1)
            '間に室内機がある場合はNG
            '2フロアが隣り合わせで、物理的には分断されている構造の場合、管が直結してしまうので、
            '室内機を含む限り、IsOuterをTrueとする。
            Dim shape2 As SdoShape = SearchSdoShapeEx(_sdoPage, parentCap.Shape.Pin, GlobalModule.ReservedLayerKeys.RefrigerantTubing, SdoShapeTypes.None, shape1, 1)
            If shape2 IsNot Nothing Then
                '２つ隣の管にもかかっている場合は、物理的な結線ではなく、jiif等上書きしてきた人が
                '結線微かな修正（ほとんど見えない差）をしてきたのだろうと思われる
                '物理的には遮断されているものと判定する
                isOuter = True
            End If

            ' A cap also counts as outer when no tube remains under it, or when its pin is at
            ' neither end of the tube found.
            If isOuter = False Then
                If shape1 Is Nothing Then
                    'キャップ以外の図面要素が完全に削除されている
                    isOuter = True
                Else
                    If CType(shape1.Tag, Tube).GetFirstVertex().Identical(parentCap.Shape.Pin) = False AndAlso CType(shape1.Tag, Tube).GetLastVertex().Identical(parentCap.Shape.Pin) = False Then
                        isOuter = True
                    End If
                End If
            End If

            If isOuter = False Then
                ' Any indoor unit whose master can connect to the cap's current owner tube makes
                ' the cap outer as well.
                If Me.IndoorUnits.Where(Function(n) n.Master(False) IsNot Nothing AndAlso n.Master(False).IsConnectable(CType(parentCap.OwnerTube, Tube))).Any = True Then
                    isOuter = True
                End If
            End If

            ' Outer caps are deleted, and so is any later cap on a tube that already has one,
            ' which keeps at most one cap per tube. OrElse stops shape1 from being read when
            ' isOuter is already True.
            If isOuter = True OrElse listCap.Contains(CType(shape1.Tag, Tube)) Then
                RemoveUndoBuffer(_sdoPage, parentCap.Shape.Key)
                _sdoPage.Shapes.Remove(parentCap.Shape, True)
                _endCaps.Remove(parentCap)
                isRemoved = True
            End If

            If isRemoved = False Then
                ' A kept cap takes the found tube as its owner, and that tube is recorded as
                ' already capped.
                parentCap.OwnerTube = CType(shape1.Tag, Tube)
                listCap.Add(parentCap.OwnerTube)
                idx += 1
            End If
        Loop

        idx = 0
        isRemoved = False
        Dim listPage As New List(Of Tube)
        Do While idx <= _pageBreaks.Count - 1
            Dim breakItem As PageBreak = _pageBreaks.ItemAt(idx)
            isRemoved = False

            If breakItem.FloorKey <> Me.ActiveFloorKey Then
                idx += 1
                Continue Do
            End If

            Dim shape1 As SdoShape = SearchSdoShapeEx(_sdoPage, breakItem.Shape.Pin, GlobalModule.ReservedLayerKeys.RefrigerantTubing, SdoShapeTypes.None, Nothing, 1)
            ' A page break whose pin touches no tube ends up with a Nothing tube and is deleted
            ' below.
            Dim tubeItem As Tube = If(shape1 Is Nothing, Nothing, CType(shape1.Tag, Tube))

            Dim isOuter As Boolean = False
            ' isOuter is only evaluated when the tube has at least one inlet and one outlet. Only
            ' the first item on each side decides its type.
            If tubeItem IsNot Nothing AndAlso tubeItem.InItems.Count > 0 AndAlso tubeItem.OutItems.Count > 0 Then
                Dim inType As ObjectTypeKeys = GlobalModule.GetObjectType(tubeItem.InItems(0))
                Dim outType As ObjectTypeKeys = GlobalModule.GetObjectType(tubeItem.OutItems(0))
                Select Case inType
                    Case ObjectTypeKeys.室外機, ObjectTypeKeys.分岐菅, ObjectTypeKeys.ヘッダー, ObjectTypeKeys.電磁弁, ObjectTypeKeys.立ち管
                        Select Case outType
                            ' These outlet types always allow the page break after any of the
                            ' listed inlet types.
                            Case ObjectTypeKeys.分岐菅, ObjectTypeKeys.ヘッダー, ObjectTypeKeys.立ち管
                                '冷媒配管の一番端に置けるのはソリッド以外なので、下記は当てはまらない
                                '室外機  →   (シングル  or  上側マルチ分岐菅以外の分岐菅)     |      シングルR32　  出の管 が　その前（入）の分岐の先  で終る 　　
                                '分岐菅　 →   (シングル  or  上側マルチ分岐菅以外の分岐菅 or 立ち管)     |      シングルR32　  出の管 が　その前（入）の分岐の先  で終る 　　
                                '立ち管　 →   (シングル  or  上側マルチ分岐菅以外の分岐菅)     |      シングルR32　  出の管 が　その前（入）の分岐の先  で終る　　

                                isOuter = True

                            ' A flow selector outlet allows the page break only when its master is
                            ' multi; a selector without a master does not.
                            Case ObjectTypeKeys.電磁弁
                                '(シングル  or  上側マルチ分岐菅以外の分岐菅) → シングルR32      の先  で終る
                                Dim sel As FlowSelector = tubeItem.OutItems(0)
                                If sel.Master IsNot Nothing AndAlso Object.Equals(sel.Master.IsMulti, True) Then
                                    isOuter = True
                                End If
                        End Select
                End Select
            End If

            ' A page break survives only when its tube was found, has no earlier page break, and
            ' isOuter is True; in every other case it is deleted.
            If tubeItem Is Nothing OrElse listPage.Contains(tubeItem) OrElse Object.Equals(isOuter, True) = False Then
                RemoveUndoBuffer(_sdoPage, breakItem.Shape.Key)
                _sdoPage.Shapes.Remove(breakItem.Shape, True)
                _pageBreaks.Remove(breakItem)
                isRemoved = True
            End If

            If isRemoved = False Then
                breakItem.OwnerTube = CType(shape1.Tag, Tube)
                listPage.Add(breakItem.OwnerTube)
                idx += 1
            End If
        Loop

        ' The flags are recomputed for every tube from the items kept in the three loops above.
        For Each parentTube As Tube In _tubes
            parentTube.BallValveConnected = listBall.Contains(parentTube)
            parentTube.PageBreakConnected = listPage.Contains(parentTube)
        Next

    End Sub


End Class
