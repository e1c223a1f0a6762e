' Adds and removes controller images on the drawing page, and finds images by group, manager
' position and interface chain. AddController finds the shape under the drop point and picks a
' type-specific drawing routine from the dragged master's controller type. The RemoveController
' family removes images in a fixed order: relay-interface and touch-screen bookkeeping first, then
' cascades to children by rank, then parentChild_DisconnectRemove unlinks the image, and only
' after that are its page shape and collection entry removed. All of them share _tubingSystem's
' page, the _joinRs485Setting map and this collection, and removals recurse through
' RemoveController.
Imports System.ComponentModel
Imports Belnedex.DrawingObjects
Partial Public Class CentralControllerImages
    Inherits SpgDocumentCountKeyCollectionBase(Of CentralControllerImages, CentralControllerImage)

    ''' <summary>
    ''' Starts at the children of key, follows the first child flagged IsInterfaceDrawHorizon, and
    ''' descends until it reaches a horizon child with no children. Example: A has children B (not
    ''' horizon) and C (horizon), and C has only child D (horizon, no children); the result is D.
    ''' Expects key and every child key to resolve to an image.
    ''' </summary>
    Public Function SearchChildMostInterfaceDrawHorizon(ByVal key As Integer) As CentralControllerImage
        Dim ret As CentralControllerImage
        Dim parent As CentralControllerImage = SearchControllerKey(key)
        Dim target As CentralControllerImage
        For i = 0 To parent.ChildKeys.Count - 1 Step 1
            target = SearchControllerKey(parent.ChildKeys(i))
            If target.IsInterfaceDrawHorizon Then
                If target.ChildKeys.Count = 0 Then
                    ret = target
                Else
                    ret = SearchChildMostInterfaceDrawHorizon(target.Key)
                End If
                ' Only the first horizon child is explored, so if nothing deeper qualifies this
                ' returns Nothing without trying later siblings.
                Return ret
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Returns the manager in the group with the smallest Pin.Y, or Nothing if the group has no
    ''' manager.
    ''' </summary>
    Public Function SearchFirstManager(ByVal groupKey As Integer) As CentralControllerImage
        Dim ret As CentralControllerImage = Nothing
        For Each ccimage In Me
            If ccimage.GroupKey = groupKey AndAlso ccimage.IsManager Then
                If ret Is Nothing Then
                    ret = ccimage
                Else
                    ' The comparison is strict, so on equal Y the manager met first in enumeration
                    ' order is kept.
                    If ret.ImageShape.Pin.Y > ccimage.ImageShape.Pin.Y Then
                        ret = ccimage
                    End If
                End If
            End If
        Next
        Return ret
    End Function
    ''' <summary>
    ''' Mirror of SearchFirstManager that keeps the largest Pin.Y. With managers at Y 100, 300 and
    ''' 300, it returns the first one met at 300.
    ''' </summary>
    Public Function SearchLastManager(ByVal groupKey As Integer) As CentralControllerImage
        Dim ret As CentralControllerImage = Nothing
        For Each ccimage In Me
            If ccimage.GroupKey = groupKey AndAlso ccimage.IsManager Then
                If ret Is Nothing Then
                    ret = ccimage
                Else
                    If ret.ImageShape.Pin.Y < ccimage.ImageShape.Pin.Y Then
                        ret = ccimage
                    End If
                End If
            End If
        Next
        Return ret
    End Function

    ''' <summary>
    ''' Counts images whose GroupKey equals groupKey. With isCheckLine2 it also counts images whose
    ''' GroupKeyLineSetting equals groupKey, so an image matching both is counted twice (two for one
    ''' image).
    ''' </summary>
    Public Function ChildCount(ByVal groupKey As Integer, Optional ByVal isCheckLine2 As Boolean = False) As Integer
        Dim ret As Integer = 0
        For Each ccimage In Me
            If ccimage.GroupKey = groupKey Then
                ret = ret + 1
            End If
            If isCheckLine2 Then
                ' GroupKeyLineSetting can be Nothing; such images add nothing to the line-2 count.
                If Not ccimage.GroupKeyLineSetting Is Nothing Then
                    If ccimage.GroupKeyLineSetting = groupKey Then
                        ret = ret + 1
                    End If
                End If
            End If
        Next
        Return ret
    End Function

    ''' <summary>
    ''' Returns the first image in enumeration order whose GroupKeyLineSetting equals groupKey, else
    ''' Nothing.
    ''' </summary>
    Public Function SearchLine2(ByVal groupKey As Integer) As CentralControllerImage
        For Each ccimage In Me
            If ccimage.GroupKeyLineSetting = groupKey Then
                Return ccimage
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Drops the dragged master at pastePoint. With parentGroup, the drop lands in that group.
    ''' Without it, the group comes from the controller image under the point. Returns Nothing when
    ''' no shape is found under the point, and otherwise returns the created image only when
    ''' AllResult is True, except for the first drop into an empty group.
    ''' </summary>
    Public Function AddController(ByVal parentGroup As ThumbnailImageGroup, ByVal pastePoint As SdoPoint, ByVal activeActionShapes As SdoShapeCollection, Optional ByVal AllResult As Boolean = False) As [CentralControllerImage]
        Dim ret As [CentralControllerImage] = Nothing
        ' A canvas three blocks high is grown to nine before anything is placed. The draw area,
        ' shapes and scroll bars are refreshed, and the view is scrolled back to the top.
        If _tubingSystem.CanvasBlockCount_Y = 3 Then
            _tubingSystem.CanvasBlockCount_Y = 9
            _tubingSystem.RefreshDrawArea(Nothing)
            _tubingSystem.SdoPage.Shapes.RefreshAll()
            _tubingSystem.SdoPage.AdjustScrollBarPos()
            _tubingSystem.SdoPage.SetWindowVScrollBarScroll(0)
        End If
        Dim target As SdoShape = _tubingSystem.SearchSdoShapeEx(_tubingSystem.SdoPage, pastePoint, ReservedLayerKeys.None, SdoShapeTypes.None, Nothing, 1)
        If Not target Is Nothing Then
            ' The first hit can be the dragged shape itself. In that case the search runs again,
            ' passing that shape so the shape underneath is found instead.
            If target.Equals(activeActionShapes(0)) Then
                target = _tubingSystem.SearchSdoShapeEx(_tubingSystem.SdoPage, pastePoint, ReservedLayerKeys.None, SdoShapeTypes.None, target, 1)
            End If
        End If
        If Not target Is Nothing Then
            ' The dragged image shape's Tag carries the FixedCentralController master, and its Key
            ' decides the controller type below.
            Dim master As FixedCentralController = CType(CType(activeActionShapes(0), SdoImageShape).Tag, FixedCentralController)
            If Not parentGroup Is Nothing Then
                ' For a group with no members yet, drawAddThumbnail builds the first entry. Its
                ' result is returned whatever AllResult says.
                If ChildCount(parentGroup.Key) = 0 Then
                    ret = drawAddThumbnail(parentGroup, pastePoint, activeActionShapes, master, target)
                Else
                    Dim tmp0 As [CentralControllerImage] = Nothing
                    Dim retemp As CONTROLLER_TYPE_ENUM
                    retemp = [CentralControllerImage].CheckControllerType(master.Key)
                    ' In the group case, TouchScreen and OldBACNet share the touch-screen routine,
                    ' and BACNet joins Case Else in drawAddOther.
                    Select Case retemp
                        Case CONTROLLER_TYPE_ENUM.ScheduleTimer
                            tmp0 = drawAddScheduleTimerToThumbnail(parentGroup, pastePoint, activeActionShapes, master, target)
                        Case CONTROLLER_TYPE_ENUM.Controller
                            tmp0 = drawAddController(parentGroup.Key, pastePoint, activeActionShapes, master, target)
                        Case CONTROLLER_TYPE_ENUM.Manager
                            tmp0 = drawAddManager(parentGroup.Key, pastePoint, activeActionShapes, master, target)
                        Case CONTROLLER_TYPE_ENUM.TouchScreen
                            tmp0 = drawAddTouchScreenToThumbnail(parentGroup.Key, pastePoint, activeActionShapes, master, target)
                        Case CONTROLLER_TYPE_ENUM.OldBACNet
                            tmp0 = drawAddTouchScreenToThumbnail(parentGroup.Key, pastePoint, activeActionShapes, master, target)
                        Case CONTROLLER_TYPE_ENUM.NetRelayInterfaces
                            tmp0 = drawAddNetRelayInterface(parentGroup.Key, pastePoint, activeActionShapes, master, target)
                        Case CONTROLLER_TYPE_ENUM.BACNet
                            tmp0 = drawAddOther(parentGroup.Key, pastePoint, activeActionShapes, master, target)
                        ' Interfaces, HubSwitch and Pc have no routine here, so tmp0 stays Nothing
                        ' and nothing is drawn.
                        Case CONTROLLER_TYPE_ENUM.Interfaces
                        Case CONTROLLER_TYPE_ENUM.HubSwitch
                        Case CONTROLLER_TYPE_ENUM.Pc
                        Case Else
                            tmp0 = drawAddOther(parentGroup.Key, pastePoint, activeActionShapes, master, target)
                    End Select
                    If AllResult Then
                        ret = tmp0
                    Else
                        ret = Nothing
                    End If
                End If
            Else
                ' Without a group, the drop target's controller image supplies the GroupKey. The
                ' target shape must therefore belong to a controller image.
                Dim targetImage As [CentralControllerImage] = SearchControllerImageKey(target.Key)
                Dim tmp0 As [CentralControllerImage] = Nothing
                Dim retemp As CONTROLLER_TYPE_ENUM
                retemp = [CentralControllerImage].CheckControllerType(master.Key)
                Select Case retemp
                    Case CONTROLLER_TYPE_ENUM.ScheduleTimer
                        tmp0 = drawAddScheduleTimerToNotThumbnail(targetImage.GroupKey, pastePoint, activeActionShapes, master, target)
                    Case CONTROLLER_TYPE_ENUM.Controller
                        tmp0 = drawAddController(targetImage.GroupKey, pastePoint, activeActionShapes, master, target)
                    Case CONTROLLER_TYPE_ENUM.Manager
                        tmp0 = drawAddManager(targetImage.GroupKey, pastePoint, activeActionShapes, master, target)
                    Case CONTROLLER_TYPE_ENUM.TouchScreen, CONTROLLER_TYPE_ENUM.OldBACNet
                        tmp0 = drawAddTouchScreenToNotThumbnail(targetImage.GroupKey, pastePoint, activeActionShapes, master, target)
                    Case CONTROLLER_TYPE_ENUM.Interfaces
                        tmp0 = drawAddInterfaceHorizonToNotThumbnail(targetImage.GroupKey, pastePoint, activeActionShapes, master, target)
                    ' In this branch NetRelayInterfaces, HubSwitch, Pc and BACNet add nothing,
                    ' unlike in the group branch above.
                    Case CONTROLLER_TYPE_ENUM.NetRelayInterfaces
                    Case CONTROLLER_TYPE_ENUM.HubSwitch
                    Case CONTROLLER_TYPE_ENUM.Pc
                    Case CONTROLLER_TYPE_ENUM.BACNet
                    Case Else
                        tmp0 = drawAddOther(targetImage.GroupKey, pastePoint, activeActionShapes, master, target)
                End Select
                If AllResult Then
                    ret = tmp0
                Else
                    ret = Nothing
                End If
            End If
        End If
        Return ret
    End Function

    ''' <summary>
    ''' Removes one image and its dependants. deleteChild cascades removal to children by rank.
    ''' isFirst is True only for the outermost call, so the touch-screen cascades run once;
    ''' recursive calls pass False. An unknown key does nothing.
    ''' </summary>
    Public Sub RemoveController(ByVal key As Integer, Optional ByVal deleteChild As Boolean = True, Optional isFirst As Boolean = True)
        If Contains(key) Then
            Dim removeImage As [CentralControllerImage] = Me(key)
            ' A net relay interface registered in _joinRs485Setting must hand its RS-485 join on
            ' before it goes.
            If removeImage.IsNetRelayInterface AndAlso _joinRs485Setting.ContainsKey(key) Then
                If removeImage.ChildKeys.Any Then
                    ' When it has children, setJoinRs485Children receives the join value and the
                    ' departing key.
                    setJoinRs485Children(_joinRs485Setting(key), key)
                Else
                    ' Otherwise, the first image whose JoinRs485Keys lists this key takes over the
                    ' removed image's parents and moves to the first parent's X, keeping its own
                    ' Y.
                    Dim multiControllerImages = Me.Where(Function(e) e.JoinRs485Keys IsNot Nothing AndAlso e.JoinRs485Keys.Contains(key))
                    If multiControllerImages.Any Then  ' join to line is NetRelayInterfaces, but not interface
                        Dim multiControllerImage = multiControllerImages.First
                        multiControllerImage.ParentKeys.Clear()
                        multiControllerImage.ParentKeys.AddRange(removeImage.ParentKeys)
                        If multiControllerImage.ParentKeys.Any Then
                            Dim masterPin As Double = Me(multiControllerImage.ParentKeys(0)).ImageShape.Pin.X
                            multiControllerImage.ImageShape.Pin = New SdoPoint(masterPin, multiControllerImage.ImageShape.Pin.Y)
                        End If
                    End If
                End If

                ' The TubingSystem titled "Central Controls" holds the CentralControl, which drops
                ' this image from its subordinates. If that system is absent, this step is
                ' skipped.
                Dim tubingSystems As TubingSystem = _tubingSystem.Document.TubingSystems.ItemOfText("Central Controls")
                If tubingSystems IsNot Nothing Then
                    Dim ctrlgrp As CentralControl = CentralControl.GetInstance(tubingSystems)
                    ctrlgrp.RemoveAdrsSubordinate(removeImage)
                End If
                Dim joinRs485Value As Integer = _joinRs485Setting(key)
                _joinRs485Setting.Remove(key)
            End If
            ' Removing a touch screen or old BACnet image from the top level also removes the
            ' first horizon-interface sibling under the same parent.
            If removeImage.IsTouchScreen OrElse removeImage.IsOldBacNet Then
                If isFirst AndAlso removeImage.ParentKeys.Any Then
                    Dim parentkey As Integer = removeImage.ParentKeys(0)
                    If Contains(parentkey) Then
                        Dim childKeys = Me(removeImage.ParentKeys(0)).ChildKeys.Where(Function(childKey) Contains(childKey) AndAlso Me(childKey).IsInterfaceDrawHorizon)
                        If childKeys.Any Then
                            RemoveController(childKeys.First, True, False)
                        End If
                    End If
                End If
            End If
            If removeImage.IsTouchScreen Then
                If isFirst AndAlso removeImage.ParentKeys.Any Then
                    Dim parentkey As Integer = removeImage.ParentKeys(0)
                    If Contains(parentkey) Then
                        Dim parent = CType(Me(parentkey).ImageShape, SdoImageShape)
                        ' A touch screen whose parent's master has category 35004 also takes that
                        ' parent with it. The parent is removed without cascading to its own
                        ' children.
                        If CType(parent.Tag, FixedCentralController).Category = 35004 Then
                            RemoveController(parentkey, False, False)
                        End If
                    End If
                End If
            End If
            If deleteChild Then
                Dim deleteController As [CentralControllerImage] = Nothing
                Dim targetRank As Integer = removeImage.Rank
                If Me(key).ChildKeys.Count > 0 Then
                    ' Walks backwards so that, if a recursive removal shortens ChildKeys, the
                    ' indexes not yet visited stay valid.
                    For i As Integer = removeImage.ChildKeys.Count - 1 To 0 Step -1
                        Dim checkchild As [CentralControllerImage] = Me(removeImage.ChildKeys(i))
                        Dim bDelete As Boolean = False
                        ' A child goes when it ranks lower, or when ranks are equal and below 30.
                        ' Example: rank 20 over rank 20 deletes, rank 30 over rank 30 keeps, and
                        ' rank 30 over rank 10 deletes.
                        If targetRank > checkchild.Rank Then '上位権限で削除
                            bDelete = True
                        ElseIf targetRank = checkchild.Rank AndAlso targetRank < 30 Then
                            bDelete = True
                        End If

                        If bDelete Then
                            RemoveController(removeImage.ChildKeys(i), True, False)
                        Else '残ったコントローラー
                            ' Because the walk is backwards, the child kept here at the end is the
                            ' surviving child with the lowest index.
                            deleteController = checkchild
                        End If
                    Next
                End If
                If removeImage.ParentKeys.Count > 0 Then '親子スイッチ
                    Dim parent As [CentralControllerImage] = SearchControllerKey(removeImage.ParentKeys(0))
                    ' The removed image is unlinked from its parent, with the surviving child
                    ' passed along. The survivor is then shifted horizontally to line up with that
                    ' parent.
                    parentChild_DisconnectRemove(removeImage, parent, deleteController)
                    If Not deleteController Is Nothing Then
                        ' Shift is parent X minus survivor X, rounded to an integer. Example:
                        ' parent at 400 and survivor at 600 give -200.
                        Dim moveX As Integer = Convert.ToInt32(parent.ImageShape.Pin.X - deleteController.ImageShape.Pin.X)
                        If moveX <> 0 Then
                            Me.MoveHorizon(deleteController.Key, moveX, True)
                        End If
                    End If
                End If
            End If

            ' The steps above can already remove key through recursion, so unlinking and shape
            ' removal run only if it is still present.
            If Me.Contains(key) Then
                If removeImage.ParentKeys.Count > 0 Then
                    Dim parent As CentralControllerImage = SearchControllerKey(removeImage.ParentKeys(0))
                    ' With deleteChild True, the parent link was already handled in the cascade
                    ' block above, so it is unlinked here only when no cascade ran.
                    If Not deleteChild Then
                        If removeImage.ChildKeys.Count = 0 Then
                            parentChild_DisconnectRemove(removeImage, parent, Nothing)
                        Else
                            For i As Integer = removeImage.ChildKeys.Count - 1 To 0 Step -1
                                Dim child As CentralControllerImage = SearchControllerKey(removeImage.ChildKeys(i))
                                parentChild_DisconnectRemove(removeImage, parent, child)
                            Next
                        End If
                    End If
                Else
                    ' A root image releases each child with no parent to pass on, whatever
                    ' deleteChild says.
                    If removeImage.ChildKeys.Count > 0 Then
                        For i As Integer = removeImage.ChildKeys.Count - 1 To 0 Step -1
                            Dim child As CentralControllerImage = SearchControllerKey(removeImage.ChildKeys(i))
                            parentChild_DisconnectRemove(removeImage, Nothing, child)
                        Next
                    End If
                End If
                ' The page shape goes first and the page is refreshed, and only then is the
                ' collection entry removed.
                _tubingSystem.SdoPage.Shapes.Remove(removeImage.ImageShapeKey, True)
                _tubingSystem.SdoPage.Shapes.RefreshAll()
                Me.Remove(key)
                ' After the removal, PCs and hub switches are tidied under the group's last
                ' manager (largest Y), provided any PC or hub switch remains.
                If Me.Any(Function(e) e.IsPC OrElse e.IsHubSwitch) Then
                    Dim removeAllPC_HubSwitch As Boolean = True
                    Dim firstPCPinMaster As Double = 0
                    Dim ccimage2 As CentralControllerImage = Me.SearchLastManager(removeImage.GroupKey)
                    If Not ccimage2 Is Nothing Then
                        If ccimage2.Master.Category = 35001 Then
                            ' The hub-switch keys are copied to a list before the removal loop,
                            ' because each RemoveController call changes the links being read.
                            Dim tbRemoveHubSwitch As List(Of Integer) = ccimage2.ChildKeys.Where(Function(childKey) Contains(childKey) AndAlso Me(childKey).IsHubSwitch).ToList
                            For Each item As Integer In tbRemoveHubSwitch
                                RemoveController(item, True, False)
                            Next
                        Else
                            ' Walks backwards, so firstPCPinMaster ends at the X of the
                            ' lowest-index PC or hub child. It stays 0 if there is none.
                            For i As Integer = ccimage2.ChildKeys.Count - 1 To 0 Step -1
                                Dim ccimage1 As CentralControllerImage = SearchControllerKey(ccimage2.ChildKeys(i))
                                If Not ccimage1 Is Nothing Then
                                    If ccimage1.IsPC OrElse ccimage1.IsHubSwitch Then
                                        firstPCPinMaster = ccimage1.ImageShape.Pin.X
                                    End If
                                    ' The flag survives only if every other child is a schedule
                                    ' timer or an interface.
                                    If Not ccimage1.IsPC AndAlso Not ccimage1.IsHubSwitch Then
                                        If Not ccimage1.IsScheduleTimer AndAlso Not ccimage1.IsInterface Then
                                            removeAllPC_HubSwitch = False
                                        End If
                                    End If
                                End If
                            Next
                            ' If the manager is not aligned with that PC, each PC or hub switch in
                            ' the group lying left of the group's topmost parent moves 200 to the
                            ' right.
                            If Not ccimage2.ImageShape.Pin.X = firstPCPinMaster Then
                                If removeAllPC_HubSwitch Then
                                    For Each obj As CentralControllerImage In Me
                                        If obj.GroupKey = removeImage.GroupKey Then
                                            If obj.IsPC OrElse obj.IsHubSwitch Then
                                                Dim tmpCCImagesParent As CentralControllerImage = SearchParentMost(obj.GroupKey)
                                                If obj.ImageShape.Pin.X < tmpCCImagesParent.ImageShape.Pin.X Then
                                                    MoveHorizon(obj.Key, 200, False)
                                                End If
                                            End If
                                        End If
                                    Next
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' For a manager only, removes each child that is a horizon interface or a schedule timer.
    ''' Children that do not resolve are skipped.
    ''' </summary>
    Public Sub RemoveControllerChilds(ByVal key As Integer)
        If Me(key).ChildKeys.Count > 0 Then
            For i As Integer = Me(key).ChildKeys.Count - 1 To 0 Step -1
                Dim child As CentralControllerImage = SearchControllerKey(Me(key).ChildKeys(i))
                If Me(key).IsManager AndAlso Not child Is Nothing Then
                    If child.IsInterfaceDrawHorizon OrElse child.IsScheduleTimer Then
                        RemoveController(Me(key).ChildKeys(i))
                    End If
                End If
            Next
        End If
    End Sub
    ''' <summary>
    ''' Removes one image and closes up the layout around it. Same-row and horizon schedule-timer
    ''' children are cleared first, then the image is unlinked, its shape and entry are removed, and
    ''' the rows below are pulled in.
    ''' </summary>
    Public Sub RemoveControllerInter(ByVal key As Integer, Optional ByVal deleteChildHorizon As Boolean = True)
        If deleteChildHorizon AndAlso Me(key).ChildKeys.Count > 0 Then
            Dim listDelete As List(Of Integer) = New List(Of Integer)
            listDelete.Clear()
            ' Keys are collected first and removed afterwards, so ChildKeys is not changed while
            ' it is being indexed.
            For i As Integer = 0 To Me(key).ChildKeys.Count - 1
                ' A child at exactly the same Pin.Y sits on the parent's row and is removed with
                ' it.
                If Me(key).ImageShape.Pin.Y = Me(Me(key).ChildKeys(i)).ImageShape.Pin.Y Then
                    listDelete.Add(Me(key).ChildKeys(i))
                End If
                If Me(Me(key).ChildKeys(i)).IsScheduleTimerDrawHorizon Then
                    Dim ccitemp As CentralControllerImage = Me(Me(key).ChildKeys(i))
                    ' The row gap is closed by 200 only when no manager still hangs from this
                    ' schedule timer.
                    If Not Me.Any(Function(e) e.ParentKeys IsNot Nothing AndAlso e.ParentKeys.Contains(ccitemp.Key) AndAlso e.IsManager) Then
                        MoveObjectAddRow(ccitemp.ImageShape.Pin.Y, -200)
                    End If
                    listDelete.Add(ccitemp.Key)
                End If
            Next
            ' A child matching both tests is listed twice. The second RemoveController call finds
            ' it gone and does nothing.
            For Each key_Remove As Integer In listDelete
                RemoveController(key_Remove)
            Next
        End If
        Dim isManagerLastlyDeleted As Boolean = False
        If Me(key).IsController OrElse Me(key).IsScheduleTimer Then
            Dim ccimagegroupkey = Me(key).GroupKey
            ' If this is the group's last controller while a manager exists, the rows from 100
            ' above it are pulled up by 200. The later downward shuffle of the child is then
            ' skipped.
            If Me.Any(Function(e) e.IsManager AndAlso e.GroupKey = ccimagegroupkey) Then
                If Not Me.Any(Function(e) e.IsController AndAlso e.GroupKey = ccimagegroupkey AndAlso e.Key <> key) Then

                    MoveObjectAddRow(Me(key).ImageShape.Pin.Y + -100, -200)
                    isManagerLastlyDeleted = True
                End If
            End If
        End If


        Dim controllerImageParent As CentralControllerImage = Nothing
        Dim controllerImageChild As CentralControllerImage = Nothing
        ' Only the first parent and the first child are passed to parentChild_DisconnectRemove.
        If Me(key).ParentKeys.Count > 0 Then
            controllerImageParent = Me(Me(key).ParentKeys(0))
        End If
        If Me(key).ChildKeys.Count > 0 Then
            controllerImageChild = Me(Me(key).ChildKeys(0))
        End If
        parentChild_DisconnectRemove(Me(key), controllerImageParent, controllerImageChild)
        _tubingSystem.SdoPage.Shapes.Remove(Me(key).ImageShapeKey, True)
        _tubingSystem.SdoPage.Shapes.RefreshAll()
        Me.Remove(Me(key))
        ' The child's downward re-layout runs only when the row collapse above did not already
        ' happen.
        If Not controllerImageChild Is Nothing Then
            If Not isManagerLastlyDeleted Then
                moveChildDeflagControllerDown(controllerImageChild)
            End If
        End If
        clearComments()
    End Sub

    ''' <summary>
    ''' Acts only on a horizon-drawn interface. It is unlinked from its first parent and first child
    ''' and removed from the page and the collection, and that child is then re-laid out leftwards.
    ''' </summary>
    Public Sub RemoveControllerHorizonInter(ByVal key As Integer)
        Dim controllerImageParent As CentralControllerImage = Nothing
        Dim controllerImageChild As CentralControllerImage = Nothing
        If Me(key).IsInterfaceDrawHorizon Then
            If Me(key).ParentKeys.Count > 0 Then
                controllerImageParent = Me(Me(key).ParentKeys(0))
            End If
            If Me(key).ChildKeys.Count > 0 Then
                controllerImageChild = Me(Me(key).ChildKeys(0))
            End If
            parentChild_DisconnectRemove(Me(key), controllerImageParent, controllerImageChild)
            Dim pinX As Double = Me(key).ImageShape.Pin.X
            Dim isHorizon As Boolean = Me(key).IsInterfaceDrawHorizon
            _tubingSystem.SdoPage.Shapes.Remove(Me(key).ImageShapeKey, True)
            _tubingSystem.SdoPage.Shapes.RefreshAll()
            Me.Remove(Me(key))
            If Not controllerImageChild Is Nothing Then
                moveChildDeflagControllerLeft(controllerImageChild)
            End If
            clearComments()
        End If
    End Sub

    ''' <summary>
    ''' Snapshots the group's members before removing them, because removing while enumerating this
    ''' collection would break the enumeration.
    ''' </summary>
    Public Sub RemoveControllers(ByVal groupKey As Integer)
        Dim listShape As List(Of CentralControllerImage) = New List(Of CentralControllerImage)
        listShape.Clear()
        For Each ccimage In Me
            If ccimage.GroupKey = groupKey Then
                listShape.Add(ccimage)
            End If
        Next
        For Each ccimage In listShape
            ' deleteChild False stops the rank cascade. Members already removed by recursion are
            ' skipped by the Contains check in RemoveController.
            RemoveController(ccimage.Key, False)
        Next
        clearComments()
    End Sub

    ''' <summary>
    ''' Removes horizon-interface children of a relay interface. If it has an RS-485 join, the
    ''' children of every relay interface sharing the same join value are included.
    ''' </summary>
    Private Sub removeRelayInterfaceChildHorizonInterface(ByVal relayIFKey As Integer)
        Dim ccimage As CentralControllerImage = Me(relayIFKey)
        Dim listHorizonKey As List(Of Integer) = New List(Of Integer)
        If JoinRs485Setting.ContainsKey(ccimage.Key) Then
            Dim rs485Key As Integer = JoinRs485Setting(ccimage.Key)

            ' Each key in JoinRs485Setting with that value must be present in this collection.
            For Each kvp As KeyValuePair(Of Integer, Integer) In JoinRs485Setting.Where(Function(pair) pair.Value = rs485Key)
                Dim cci2 As CentralControllerImage = Me(kvp.Key)
                listHorizonKey.AddRange(cci2.ChildKeys.Where(Function(chiledKey) Contains(chiledKey) AndAlso Me(chiledKey).IsInterfaceDrawHorizon).ToList)
            Next
        Else
            listHorizonKey = ccimage.ChildKeys.Where(Function(chiledKey) Contains(chiledKey) AndAlso Me(chiledKey).IsInterfaceDrawHorizon).ToList
        End If
        ' The whole list is built before any removal, so the removals cannot change the set being
        ' read.
        For Each key As Integer In listHorizonKey
            RemoveController(key)
        Next
    End Sub

End Class
