' Keeps a keyed collection of controller images for a system drawing, linked into a tree through
' each image's ParentKeys and ChildKeys lists, and edits those links and the images' positions.
' setJoinRs485Children moves the child found below the heads of an RS485 join group under one
' chosen head, or removes that child when no other head qualifies.
' RemoveThisTCCLinkFromSmartCompliantManagers detaches managers from a group and relinks them into
' the group marked in GroupKeyLineSetting, through parentChild_DisconnectRemove and
' parentChild_ConnectAdd, which update both sides of each link. CanDropToolBoxItem decides whether
' a toolbox item may be dropped at a point, and the remaining helpers shift subtrees, clear error
' marks and refresh cached masters, images and flags.
Imports C = VALVIRIO.SystemDrawing.Model.CentralControllerImages
Imports Belnedex.DrawingObjects

Partial Public Class CentralControllerImages
    Inherits SpgDocumentCountKeyCollectionBase(Of C, CentralControllerImage)

#Region "Fields"

#End Region

#Region "Method"

    ''' <summary>
    ''' Scans the _joinRs485Setting entries whose value equals groupValue and looks up each key as a
    ''' head image. It picks a child lying below a head as exceptItem, and the head with the
    ''' smallest X other than exceptKey as the new parent. If both exist, the child is relinked
    ''' under that head. If a child exists but no such head does, the child is removed. A positive
    ''' exceptKey marks a manual binding, and that image's children are cleared at the end.
    ''' </summary>
    Private Sub setJoinRs485Children(groupValue As Integer, Optional exceptKey As Integer = 0)
        '要先處理，所以只傳過來groupValue就好
        Dim exceptItems As New List(Of Integer)
        ' Overwritten by each head that has a child below it, so after the loop it holds the child
        ' from the last such head in enumeration order.
        Dim exceptItem As CentralControllerImage = Nothing
        ' Starts at Double.MaxValue so the first eligible head always wins. It then keeps the
        ' smallest Pin.X seen, even though it is named as a Y.
        Dim exceptY As Double = Double.MaxValue
        ' Stays 0 when every head found is exceptKey. The later check for a value above zero
        ' treats that as having no target head.
        Dim exceptKeyDargKey = 0
        For Each input As KeyValuePair(Of Integer, Integer) In _joinRs485Setting.Where(Function(row) row.Value = groupValue)  '一定組數只要抓第一組就好
            Dim exceptHead As CentralControllerImage = SearchControllerKey(input.Key)
            If exceptHead IsNot Nothing Then
                If Not exceptItems.Contains(exceptHead.GroupKey) Then
                    exceptItems.Add(exceptHead.GroupKey)
                End If
                For Each col In exceptHead.ChildKeys
                    Dim myItem = Item(col)
                    ' A larger Pin.Y counts as below: a head at Y 100 with a child at Y 300
                    ' qualifies. Only the first such child of each head is taken.
                    If exceptHead.ImageShape.Pin.Y < myItem.ImageShape.Pin.Y Then
                        exceptItem = myItem
                        Exit For
                    End If
                Next
                ' The strict comparison keeps the earlier head on a tie. For example, heads at X
                ' 500 and then X 200 leave exceptKeyDargKey on the head at X 200.
                If input.Key <> exceptKey AndAlso exceptY > exceptHead.ImageShape.Pin.X Then
                    exceptY = exceptHead.ImageShape.Pin.X
                    exceptKeyDargKey = exceptHead.Key
                End If
            End If
        Next
        If exceptItem IsNot Nothing Then  '今天が例外出來拉
            If exceptKeyDargKey > 0 Then   '有其他組可以綁成 !
                ' For a manual binding, the net relay interface child of exceptKey takes over
                ' exceptKey's parent list. The first of those parents adopts it and is shifted
                ' horizontally by the parent's X minus the interface's X.
                If exceptKey > 0 Then  '手動綁定特例
                    Dim oldParentKey = Me.Item(exceptKey).ParentKeys
                    Dim oldChildKey = Me.Item(exceptKey).ChildKeys.Where(Function(childKey) Me.Item(childKey).IsNetRelayInterface)
                    If oldChildKey.Any Then
                        Dim childInterface = Me.Item(oldChildKey.First)
                        childInterface.ParentKeys.Clear()
                        childInterface.ParentKeys.AddRange(oldParentKey)
                        If oldParentKey.Any Then
                            Dim itsParent = Me.Item(oldParentKey.First)
                            itsParent.ChildKeys.Add(childInterface.Key)
                            MoveHorizon(itsParent.Key, itsParent.ImageShape.Pin.X - childInterface.ImageShape.Pin.X, True)
                        End If
                    End If
                End If
                '處理掉丟過去的子層
                Dim oldChildKeys = New List(Of Integer)
                ' Detaches exceptItem from its first parent together with every interface child of
                ' that parent. The keys are gathered first so ChildKeys is not changed while it is
                ' being enumerated.
                If exceptItem.ParentKeys.Any Then
                    oldChildKeys.Clear()
                    For Each child In Me.Item(exceptItem.ParentKeys(0)).ChildKeys
                        If Me.Item(child).IsInterface Then
                            oldChildKeys.Add(child)
                        End If
                    Next
                    For Each oldChildKeyItem In oldChildKeys
                        Me.Item(exceptItem.ParentKeys(0)).ChildKeys.Remove(oldChildKeyItem)
                    Next
                    Me.Item(exceptItem.ParentKeys(0)).ChildKeys.Remove(exceptItem.Key)
                End If
                '處理新組的關係連結
                exceptItem.ParentKeys.Clear()
                exceptItem.ParentKeys.Add(exceptKeyDargKey)
                exceptItem.GroupKey = Me.Item(exceptKeyDargKey).GroupKey
                Dim oldChildKeys2 = New List(Of Integer)
                ' Appends the target head's current children after any interface keys collected
                ' from the old parent.
                For Each child In Me.Item(exceptKeyDargKey).ChildKeys
                    oldChildKeys.Add(child)
                Next
                Me.Item(exceptKeyDargKey).ChildKeys.Clear()
                ' Clearing and then adding exceptItem first makes it the head's first child. With
                ' target children [7, 9] and collected interface keys [4], the result is
                ' [exceptItem, 4, 7, 9].
                Me.Item(exceptKeyDargKey).ChildKeys.Add(exceptItem.Key)
                For i As Integer = 0 To oldChildKeys.Count - 1
                    ' Skips duplicates and the head's own key, so a head never becomes its own
                    ' child.
                    If Not Me.Item(exceptKeyDargKey).ChildKeys.Contains(oldChildKeys(i)) AndAlso
                   Me.Item(exceptKeyDargKey).Key <> oldChildKeys(i) Then
                        Me.Item(exceptKeyDargKey).ChildKeys.Add(oldChildKeys(i))
                    End If
                Next
                For i As Integer = 0 To oldChildKeys2.Count - 1
                    If Not Me.Item(exceptKeyDargKey).ChildKeys.Contains(oldChildKeys2(i)) AndAlso
                   Me.Item(exceptKeyDargKey).Key <> oldChildKeys2(i) Then
                        Me.Item(exceptKeyDargKey).ChildKeys.Add(oldChildKeys2(i))
                    End If
                Next
                ' Rewrites the first parent entry of each child of the head. This needs every such
                ' child to already have at least one entry in ParentKeys.
                For i As Integer = 0 To Me.Item(exceptKeyDargKey).ChildKeys.Count - 1
                    Me.Item(Me.Item(exceptKeyDargKey).ChildKeys(i)).ParentKeys(0) = Me.Item(exceptKeyDargKey).Key
                Next
            Else
                ' No head other than exceptKey was found, so the child below is removed instead of
                ' relinked.
                RemoveController(exceptItem.Key, True, True)
            End If
        End If
        ' Runs whether or not a relink happened, leaving a manually bound image with no children.
        If exceptKey > 0 Then
            Me.Item(exceptKey).ChildKeys.Clear()
        End If
    End Sub

    ''<summary>
    ''清除設定的,留下重設
    ''</summary>
    Public Sub moveChildDeflagControllerDown(ByVal myselfItem As CentralControllerImage)
        Dim currentPtn As SdoPoint
        If myselfItem IsNot Nothing Then
            currentPtn = myselfItem.ImageShape.Pin
            ' Recurses into children first and then raises the item itself by decreasing Pin.Y by
            ' 200. An item for which isCheckExistsManagerUp is true stops the descent, so it and
            ' its subtree stay in place.
            If Not isCheckExistsManagerUp(myselfItem) Then
                '收攏子層
                Dim childItem As CentralControllerImage = Nothing
                For Each i In myselfItem.ChildKeys
                    childItem = SearchControllerKey(i)
                    ' SearchControllerKey may yield Nothing, and the Nothing check at the top of
                    ' the call ends that branch.
                    moveChildDeflagControllerDown(childItem)
                Next
                myselfItem.ImageShape.Pin = New SdoPoint(myselfItem.ImageShape.Pin.X, myselfItem.ImageShape.Pin.Y - 200)
                myselfItem.ImageShape.Refresh()
            End If
        End If
    End Sub

    ''<summary>
    ''清除設定的,留下重設
    ''</summary>
    Public Sub moveChildDeflagControllerLeft(ByVal myselfItem As CentralControllerImage)
        Dim currentPtn As SdoPoint
        If myselfItem IsNot Nothing Then
            currentPtn = myselfItem.ImageShape.Pin
            ' Same post-order walk as the vertical version, but it only descends through
            ' horizontally drawn interfaces and shifts each item 200 to the left.
            If myselfItem.IsInterfaceDrawHorizon Then
                '收攏子層
                Dim childItem As CentralControllerImage = Nothing
                For Each i In myselfItem.ChildKeys
                    childItem = SearchControllerKey(i)
                    moveChildDeflagControllerLeft(childItem)
                Next
                myselfItem.ImageShape.Pin = New SdoPoint(myselfItem.ImageShape.Pin.X - 200, myselfItem.ImageShape.Pin.Y)
                myselfItem.ImageShape.Refresh()
            End If
        End If
    End Sub

    ''<summary>
    ''清掉Smart Compliant的連結/限定GroupKey的設定
    ''</summary>
    Public Sub RemoveThisTCCLinkFromSmartCompliantManagers(ByVal groupKey As Integer, ByVal groups As ThumbnailImageGroups, targetManager As CentralControllerImage)
        '拿出與刪除機器同組的Smart Compliant Manager，清掉它們對應此組的設定
        Dim pendingRepairManager As New List(Of CentralControllerImage)
        ' With a target, only that manager is processed. Otherwise all smart compliant server and
        ' CC server images are processed.
        If targetManager IsNot Nothing Then
            pendingRepairManager.Add(targetManager)
        Else
            pendingRepairManager.AddRange(Me.Where(Function(row) row.Master.Category = enumACET_MASTER_CATEGORY.CATEGORY_SMART_COMPLIANT_SERVER))
            pendingRepairManager.AddRange(Me.Where(Function(row) row.Master.Category = enumACET_MASTER_CATEGORY.CATEGORY_CC_SERVER))
        End If

        ' Keys are taken from the separate pending list in ascending Y order, so upper managers
        ' are handled before lower ones.
        For Each keyValue In (From row In pendingRepairManager Order By row.ImageShape.Pin.Y Select row.Key) '先做上面的，再做下面的 

            Dim rowOfThisManager As CentralControllerImage = Me.Item(keyValue)
            '一般要與刪除機器同一組，之前所在的組別不處理或為刪除時的組別不處理
            Dim doit As Boolean = True
            ' There are three cases. A manager in groupKey without a line setting is removed. One
            ' in groupKey with a line setting is moved into that group. One outside groupKey only
            ' has its mark cleared.
            If rowOfThisManager.GroupKey = groupKey Then
                If Not rowOfThisManager.GroupKeyLineSetting.HasValue Then
                    RemoveControllerChilds(keyValue)

                    '清子層
                    '清上層
                    If Not rowOfThisManager.ParentKeys.Any OrElse Not Me.Item(rowOfThisManager.ParentKeys(0)).IsManager Then
                        Dim hubSwitchKeys = (From childKey In rowOfThisManager.ChildKeys Where Me.Item(childKey).IsHubSwitch).ToList
                        If hubSwitchKeys.Any Then
                            RemoveController(hubSwitchKeys.First, True, True)
                        End If
                    End If
                    Me.RemoveController(keyValue, False, True)
                    Continue For
                End If
            Else
                doit = False
            End If
            If doit Then
                '清項次的連線
                Dim parentMaster As CentralControllerImage = Nothing
                Dim childMaster As CentralControllerImage = Nothing
                ' The parent is the first parent entry. The child is the last child that is not a
                ' PC, hub switch, interface or horizontally drawn schedule timer.
                If rowOfThisManager.ParentKeys.Any Then
                    parentMaster = Me.Item(rowOfThisManager.ParentKeys(0))
                End If
                If rowOfThisManager.ChildKeys.Any Then
                    For Each childImage In (From childKey In rowOfThisManager.ChildKeys Select Me.Item(childKey))
                        If Not childImage.IsPC AndAlso
                            Not childImage.IsHubSwitch AndAlso
                            Not childImage.IsInterface AndAlso
                            Not childImage.IsScheduleTimerDrawHorizon Then
                            childMaster = childImage
                        End If
                    Next
                End If
                ' Splices the found parent and child directly to each other and detaches the
                ' manager from both.
                parentChild_DisconnectRemove(rowOfThisManager, parentMaster, childMaster)

                '落項次
                Dim dropBeforeY As Double = groups.Item(rowOfThisManager.GroupKeyLineSetting.Value).MinX
                Me.moveObject(rowOfThisManager.Key, dropBeforeY - rowOfThisManager.ImageShape.Pin.X, 0, True, False, rowOfThisManager.GroupKeyLineSetting)

                '重設組
                rowOfThisManager.SetGroupKey(rowOfThisManager.Rank, rowOfThisManager.GroupKeyLineSetting.Value)

                '連上層
                Dim parentMaster2 As CentralControllerImage = Nothing
                Dim childMaster2 As CentralControllerImage = Nothing
                ' Candidates are images already in the target group, excluding keys that
                ' KeyBelongsToMe reports as the manager's own.
                Dim sameGroupItems = Me.Where(Function(row) row.GroupKey = rowOfThisManager.GroupKeyLineSetting.Value AndAlso Not rowOfThisManager.KeyBelongsToMe(row.Key))

                ' A smart touch interface takes the manager with the greatest Y as its parent.
                ' Other categories take the lowest-Y image that CanBeParent accepts.
                If rowOfThisManager.Master.Category = enumACET_MASTER_CATEGORY.CATEGORY_SMART_TOUCH_INTERFACE Then
                    '例外事項。觸控面板*1允許兩個。
                    parentMaster2 = (From row In sameGroupItems
                                     Where row.IsManager).OrderByDescending(Function(row) row.ImageShape.Pin.Y).FirstOrDefault
                    ' The final OrderBy is a stable sort on Y, so the earlier X ordering only
                    ' breaks ties: the topmost, then leftmost, horizontal item wins.
                    childMaster2 = (From row In sameGroupItems
                                    Where row.IsInterfaceDrawHorizon
                                    Order By row.ImageShape.Pin.X).OrderBy(Function(row) row.ImageShape.Pin.Y).FirstOrDefault
                Else
                    parentMaster2 = (From row In sameGroupItems
                                     Where row.CanBeParent(rowOfThisManager.Master.Category)).OrderBy(Function(row) row.ImageShape.Pin.Y).FirstOrDefault
                    childMaster2 = (From row In sameGroupItems
                                    Where row.IsInterfaceDrawHorizon
                                    Order By row.ImageShape.Pin.X).OrderBy(Function(row) row.ImageShape.Pin.Y).FirstOrDefault
                End If
                ' Uses the default clear flag, so the manager's old parent entries are dropped
                ' before the new parent is added.
                parentChild_ConnectAdd(rowOfThisManager, parentMaster2, childMaster2)

                '清記號
                rowOfThisManager.GroupKeyLineSetting = Nothing

            Else
                '清記號
                rowOfThisManager.GroupKeyLineSetting = Nothing
            End If
        Next

    End Sub

    ''<summary>
    ''有la0017lines setting嗎?
    ''</summary>
    ''<param name="groupKey"></param>
    Public Function isLineSetting(ByVal groupKey As Integer) As Boolean
        For Each imageItem In Me
            ' The comparison with Is Nothing = False is the not-null test that guards the nullable
            ' comparison with groupKey.
            If imageItem.IsManager AndAlso imageItem.GroupKeyLineSetting Is Nothing = False AndAlso imageItem.GroupKeyLineSetting = groupKey Then
                Return True
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' Starts from the image under the point. If there is none, it falls back to the nearest
    ''' compatible image by Y, marking the drop as a nearby drop. A series of rules then sets or
    ''' resets canDropFlag, with later rules overriding earlier ones. A passing result goes on to
    ''' canDropItemLogicCheck.
    ''' </summary>
    Public Overloads Function CanDropToolBoxItem(ByVal targetFixedItem As FixedCentralController, ByVal groupKey As Integer, ByVal sdoPoint As SdoPoint) As Boolean
        Dim targetCandidateMaster As CentralControllerImage = SearchControllerSdoPoint(sdoPoint)
        Dim nearByCheckFlag As Boolean = False
        Dim canDropFlag As Boolean
        Dim canDropBaseItem As CentralControllerImage
        If targetCandidateMaster Is Nothing Then
            Dim nearByPtn As CentralControllerImage
            ' An item that connects to every controller may be dropped on empty space without
            ' further checks.
            If targetFixedItem.IsAllConnectControllerKeys Then
                Return True
            Else
                Dim tagetY As Double = getSdoPointY(targetFixedItem.Key)
                ' Wrapping the query in a one-element array and taking FirstOrDefault yields the
                ' query itself. The nearest compatible image below the item's Y is tried first,
                ' then the nearest one above.
                nearByPtn = {(From row In Me Where row.CanBeMe(targetFixedItem)).Where(Function(row2) row2.IsYBigger(tagetY))}.FirstOrDefault.OrderBy(Function(row2) row2.ImageShape.Pin.Y).FirstOrDefault
                If nearByPtn Is Nothing Then
                    nearByPtn = {(From row In Me Where row.CanBeMe(targetFixedItem)).Where(Function(row2) Not row2.IsYBigger(tagetY))}.FirstOrDefault _
                                                                                               .OrderByDescending(Function(row2) row2.ImageShape.Pin.Y).FirstOrDefault
                End If
            End If
            If nearByPtn IsNot Nothing Then
                nearByCheckFlag = True
                targetCandidateMaster = nearByPtn
            End If

        End If
        If targetCandidateMaster Is Nothing Then
            Return False
        Else
            canDropFlag = False

            If nearByCheckFlag Then
                ''是附近位置
                canDropFlag = True
            End If

            If targetFixedItem.IsAllConnectControllerKeys Then
                canDropFlag = True
            End If

            If targetCandidateMaster.Master.IsAllConnectControllerKeys Then
                canDropFlag = True
            End If

            If targetCandidateMaster.Master.ConnectControllers.ContainsKey(targetFixedItem.Key) Then
                canDropFlag = True
            End If
            If targetCandidateMaster.Master.Key = targetFixedItem.InsideIFKey Then
                canDropFlag = True
            End If
            If targetCandidateMaster.IsNetRelayInterface Then
                If CentralControllerImage.CheckControllerType(targetFixedItem.Key) = CONTROLLER_TYPE_ENUM.Interfaces Then
                    canDropFlag = True
                End If
            End If
            ' Comes after the permissive rules and overrides them. A manager dropped directly onto
            ' a controller, schedule timer or interface is refused, and any other manager drop is
            ' allowed.
            If CentralControllerImage.CheckControllerType(targetFixedItem.Key) = CONTROLLER_TYPE_ENUM.Manager Then
                If Not nearByCheckFlag AndAlso (targetCandidateMaster.IsController OrElse
                    targetCandidateMaster.IsScheduleTimer OrElse
                    targetCandidateMaster.IsInterface) Then
                    canDropFlag = False
                Else
                    canDropFlag = True
                End If

            End If
            ' For unknown controllers, only whether any image already occupies the point decides
            ' the result.
            If targetFixedItem.Category = enumACET_MASTER_CATEGORY.CATEGORY_UNKNOWN_CONTROLLER OrElse
            CentralControllerImage.CheckControllerType(targetFixedItem.Key) = CONTROLLER_TYPE_ENUM.UnknownController Then
                If Not Me.Any(Function(row) row.IsSdoPointOccupied(sdoPoint)) Then
                    canDropFlag = True
                Else
                    canDropFlag = False
                End If
            End If

            ' Checked last, so an interface dropped onto an interface is allowed even if an
            ' earlier rule refused it.
            If targetCandidateMaster.IsInterface Then
                If CentralControllerImage.CheckControllerType(targetFixedItem.Key) = CONTROLLER_TYPE_ENUM.Interfaces Then
                    canDropFlag = True
                End If
            End If
            If canDropFlag Then
                canDropBaseItem = targetCandidateMaster
                Return canDropItemLogicCheck(targetFixedItem, canDropBaseItem, nearByCheckFlag, groupKey)
            Else
                Return False
            End If
        End If
    End Function

    Public Sub ClearErrorMark()
        For Each imageItem In Me
            imageItem.IsError = False
        Next
    End Sub

    ''<summary>
    ''設定上下層左右的關係
    ''</summary>
    Private Sub parentChild_ConnectAdd(ByRef myselfItem As CentralControllerImage, _
                                  ByRef parentItem As CentralControllerImage, _
                                  ByRef childItem As CentralControllerImage, _
                                  Optional myselfParentClearFlag As Boolean = True _
                                  )
        ' Nothing changes when myselfItem has the same key as the parent or the child. Otherwise
        ' myselfItem is inserted between them: a link A to C becomes A to B to C.
        If myselfItem Is Nothing OrElse
        parentItem Is Nothing OrElse
        myselfItem.Key <> parentItem.Key Then

            If myselfItem Is Nothing OrElse
            childItem Is Nothing OrElse
            myselfItem.Key <> childItem.Key Then

                '上層
                If parentItem IsNot Nothing Then
                    ' The parent gains myselfItem and loses the child, and the child gains
                    ' myselfItem and loses the parent, so both sides stay consistent.
                    If Not parentItem.ChildKeys.Contains(myselfItem.Key) Then
                        parentItem.ChildKeys.Add(myselfItem.Key)
                    End If
                    If childItem IsNot Nothing Then
                        parentItem.ChildKeys.Remove(childItem.Key)
                    End If
                End If

                '下層
                If childItem IsNot Nothing Then
                    If Not childItem.ParentKeys.Contains(myselfItem.Key) Then
                        childItem.ParentKeys.Add(myselfItem.Key)
                    End If
                    If parentItem IsNot Nothing Then
                        childItem.ParentKeys.Remove(parentItem.Key)
                    End If
                End If

                '自己
                If myselfParentClearFlag Then myselfItem.ParentKeys.Clear()
                If parentItem IsNot Nothing AndAlso
                    Not myselfItem.ParentKeys.Contains(parentItem.Key) Then
                    myselfItem.ParentKeys.Add(parentItem.Key)
                End If
                If childItem IsNot Nothing AndAlso
                   Not myselfItem.ChildKeys.Contains(childItem.Key) Then
                    myselfItem.ChildKeys.Add(childItem.Key)
                End If

            End If
        End If
    End Sub
    ''<summary>
    ''解除上下層左右的關係
    ''</summary>
    Private Sub parentChild_DisconnectRemove(ByRef myselfItem As CentralControllerImage, _
                                  ByRef parentItem As CentralControllerImage, _
                                  ByRef childItem As CentralControllerImage _
                                  )
        '上層
        If parentItem IsNot Nothing Then
            ' Reverses the connect step: A to B to C becomes A to C, and B loses both links. A
            ' Nothing parent or child leaves that side untouched.
            parentItem.ChildKeys.Remove(myselfItem.Key)
            If childItem IsNot Nothing AndAlso
                Not parentItem.ChildKeys.Contains(childItem.Key) Then
                parentItem.ChildKeys.Add(childItem.Key)
            End If
        End If

        '下層
        If childItem IsNot Nothing Then
            childItem.ParentKeys.Remove(myselfItem.Key)
            If parentItem IsNot Nothing AndAlso
                Not childItem.ParentKeys.Contains(parentItem.Key) Then
                childItem.ParentKeys.Add(parentItem.Key)
            End If
        End If

        '自己
        If parentItem IsNot Nothing Then
            myselfItem.ParentKeys.Remove(parentItem.Key)
        End If
        If childItem IsNot Nothing Then
            myselfItem.ChildKeys.Remove(childItem.Key)
        End If
    End Sub

    Private Sub refreshMasters()
        For Each imageItem In Me
            imageItem.RefreshMaster(imageItem.MasterKey)
        Next
    End Sub
    ''' <summary>
    ''' The image comes from Master.ImageName, so calling refreshMasters first makes the tag and
    ''' image follow the reloaded master.
    ''' </summary>
    Private Sub refreshImageShapes()
        For Each imageItem In Me
            imageItem.ImageShape.Tag = imageItem.Master
            imageItem.ImageShape.Image = Me.Document.ImageManager.GetImage(imageItem.Master.ImageName)
        Next
    End Sub
    Private Sub refreshIsFlags()
        For Each imageItem In Me
            imageItem.RefreshIsFlag()
        Next
    End Sub

#End Region

End Class
