' Moves controller images into a thumbnail group's column and keeps their parent and child key
' links consistent, and also keeps the RS-485 join bookkeeping. LineSetting is the core path. It
' exits early for images that are already line-set or already in the target group. Otherwise it
' detaches the image from its first parent and its topmost child, splices those two together, and
' reattaches the image next to an IsManager image chosen by Pin.Y. GroupKeyLineSetting holds the
' group an image came from, and LineUnSetting and GroupLineSettingChange clear or remap that
' record. The RS-485 methods keep _joinRs485Setting mapping item keys to shared join numbers,
' merging joins on add and dropping a whole join on remove.
Imports Belnedex.DrawingObjects

Partial Public Class CentralControllerImages
    Inherits SpgDocumentCountKeyCollectionBase(Of CentralControllerImages, CentralControllerImage)

    ''' <summary>
    ''' ライン設定する
    ''' </summary>
    ''' <param name="beforePin"></param>
    ''' <param name="afterPin"></param>
    ''' <param name="shape"></param>
    ''' <param name="group"></param>
    ''' <param name="rightPinX">余白をとるため、対象の図形の右端X</param>
    ''' <remarks></remarks>
    Public Sub LineSetting(beforePin As SdoPoint, afterPin As SdoPoint, shape As SdoImageShape, group As ThumbnailImageGroup, rightPinX As Double)
        ' The image is found by the shape's key, and each early exit below puts the shape back at
        ' beforePin, which undoes the drag.
        Dim settingItem As CentralControllerImage = SearchControllerImageKey(shape.Key)
        ' An image that is grouped (GroupKey above zero) and already carries a GroupKeyLineSetting
        ' is not shifted again.
        If settingItem.GroupKey > 0 AndAlso settingItem.GroupKeyLineSetting IsNot Nothing Then
            'ライン設定済の場合ラインずらしは行わない
            settingItem.ImageShape.Pin = beforePin
            Exit Sub
        End If
        ' Dropping onto the group the image already belongs to leaves its links unchanged.
        If settingItem.GroupKey = group.Key Then
            'グルーピングしない場合は行列をずらさない
            settingItem.ImageShape.Pin = beforePin
            Exit Sub
        End If
        ' The same applies when GroupKeyLineSetting already names the target group.
        If settingItem.GroupKeyLineSetting IsNot Nothing AndAlso settingItem.GroupKeyLineSetting.Value = group.Key Then
            'グルーピングしない場合は行列をずらさない
            settingItem.ImageShape.Pin = beforePin
            Exit Sub
        End If
        ''移動先に元グループがある場合オブジェクト間を空けて挿入する
        MoveObjectInterfaceHorizonInitial(rightPinX)
        ' A left-to-right drop only records the target in GroupKeyLineSetting. GroupKey and the
        ' links stay as they were, and the shape returns to beforePin.
        If beforePin.X < afterPin.X Then
            settingItem.GroupKeyLineSetting = group.Key
            settingItem.ImageShape.Pin = beforePin
            '左から右にグルーピングしたとき
            Exit Sub
        End If
        Dim bManager As Boolean = False
        ' Only the first parent key is treated as the parent, and an image without parents gets
        ' Nothing.
        Dim itemParent As CentralControllerImage = If(settingItem.ParentKeys.Any(), Me(settingItem.ParentKeys(0)), Nothing)
        ' The Where keeps every child key, so the child chosen is the one with the smallest Pin.Y
        ' among all children.
        Dim imagesC As IEnumerable(Of CentralControllerImage) = settingItem.ChildKeys.Where(Function(x) settingItem.ChildKeys.Contains(x)).Select(Function(x) Me(x))
        Dim itemChild As CentralControllerImage = imagesC.OrderBy(Function(x) x.ImageShape.Pin.Y).FirstOrDefault()
        bManager = settingItem.Master.Category = CentralControllerImage.MasterCategory.SignalReceiver
        ' The image is unlinked from both neighbours in both directions so no one-sided key is
        ' left behind.
        If itemParent IsNot Nothing Then
            itemParent.ChildKeys.Remove(settingItem.Key)
            settingItem.ParentKeys.Remove(itemParent.Key)
        End If
        If itemChild IsNot Nothing Then
            itemChild.ParentKeys.Remove(settingItem.Key)
            settingItem.ChildKeys.Remove(itemChild.Key)
        End If
        ' Linking the old parent to the old child closes the gap, so A→item→B becomes A→B. The
        ' Contains checks avoid adding a key twice.
        If itemParent IsNot Nothing AndAlso itemChild IsNot Nothing Then
            If Not itemParent.ChildKeys.Contains(itemChild.Key) Then
                itemParent.ChildKeys.Add(itemChild.Key)
            End If
            If Not itemChild.ParentKeys.Contains(itemParent.Key) Then
                itemChild.ParentKeys.Add(itemParent.Key)
            End If
        End If

        ' Signal-receiver images are placed relative to another IsManager image, and all other
        ' images take the Else branch.
        If bManager Then
            'すでにグルーピングされている受信機の場合は
            'いっしょに移動する
            Dim aboveItem As CentralControllerImage = Nothing
            Dim bGroupedNode As Boolean = True
            ' The first choice is the IsManager image in the target group with the largest Pin.Y.
            ' Failing that, one outside the group with the largest Pin.Y is used, with ties broken
            ' by the smallest X.
            aboveItem = Me.Where(Function(item) item.GroupKey = group.Key AndAlso item.IsManager).OrderByDescending(Function(item) item.ImageShape.Pin.Y).FirstOrDefault
            If aboveItem Is Nothing Then
                aboveItem = Me.Where(Function(item) item.GroupKey <> group.Key AndAlso item.IsManager).OrderByDescending(Function(item) item.ImageShape.Pin.Y).ThenBy(Function(item) item.ImageShape.Pin.X).FirstOrDefault()
            End If
            If aboveItem Is Nothing Then
                '上に受信機がない場合はグループ化後も下へ移動
                bGroupedNode = False
                aboveItem = Me.Where(Function(item) item.GroupKey <> group.Key AndAlso item.IsManager).OrderByDescending(Function(item) item.ImageShape.Pin.Y).FirstOrDefault
            End If
            If aboveItem IsNot Nothing Then
                Dim beforeManager As CentralControllerImage = Nothing
                Dim afterManager As CentralControllerImage = Nothing
                ' The item is inserted between aboveItem and its first parent. That parent's child
                ' list is replaced by this item alone, and aboveItem's parent list by this item,
                ' so P→M becomes P→item→M.
                If bGroupedNode Then
                    '上の受信機がすでにグループ化されている場合は上に
                    If aboveItem.ParentKeys IsNot Nothing AndAlso aboveItem.ParentKeys.Count > 0 Then
                        beforeManager = Me(aboveItem.ParentKeys(0))
                    End If
                    afterManager = aboveItem
                    If beforeManager IsNot Nothing Then
                        beforeManager.ChildKeys.Clear()
                        AddUniquekey(beforeManager.ChildKeys, settingItem.Key)
                    End If
                    settingItem.ParentKeys.Clear()
                    If beforeManager IsNot Nothing Then
                        AddUniquekey(settingItem.ParentKeys, beforeManager.Key)
                    End If
                    ' ParentKeys was reset but ChildKeys was not, so children kept after the
                    ' earlier unlink remain alongside aboveItem.
                    AddUniquekey(settingItem.ChildKeys, afterManager.Key)

                    afterManager.ParentKeys.Clear()
                    AddUniquekey(afterManager.ParentKeys, settingItem.Key)

                Else
                    ''上の受信機をグループ化行列に最下行へ移動し
                    ''移動するオブジェクトの親とする
                    beforeManager = aboveItem
                    ' Here the item is added under aboveItem without clearing aboveItem's other
                    ' children.
                    AddUniquekey(beforeManager.ChildKeys, settingItem.Key)
                    settingItem.ParentKeys.Clear()
                    AddUniquekey(settingItem.ParentKeys, beforeManager.Key)
                End If
            End If
        Else
            ''移動するオブジェクトをグループ化行列に移動し
            ''移動先左上のワイヤをグループ化された最下位へ
            ''移動しグループ化オブジェクトの子とする
            ''移動先がなければ下の受信機を上に移動しグループ化行列に移動
            Dim bewowItem As CentralControllerImage = Nothing
            ' The IsManager image outside the target group with the smallest Pin.Y decides how the
            ' item is linked.
            bewowItem = Me.Where(Function(item) item.GroupKey <> group.Key AndAlso item.IsManager).OrderBy(Function(item) item.ImageShape.Pin.Y).FirstOrDefault
            If bewowItem IsNot Nothing Then
                ' A wire with two or more children hands all of them to the item, and the item
                ' becomes the wire's child, so W→{C1,C2} becomes W→item→{C1,C2}.
                If bewowItem.Master.Category = CentralControllerImage.MasterCategory.Wire AndAlso bewowItem.ChildKeys.Count > 1 Then
                    Dim beforeManager As CentralControllerImage = bewowItem
                    ' ToList copies the keys because beforeManager.ChildKeys is changed inside the
                    ' loop.
                    For Each child As Integer In bewowItem.ChildKeys.ToList()
                        Dim item As CentralControllerImage = Me(child)
                        RemoveUniquekey(item.ParentKeys, beforeManager.Key)
                        AddUniquekey(item.ParentKeys, settingItem.Key)
                        AddUniquekey(settingItem.ChildKeys, child)
                        RemoveUniquekey(beforeManager.ChildKeys, child)
                    Next
                    AddUniquekey(settingItem.ParentKeys, beforeManager.Key)
                    AddUniquekey(beforeManager.ChildKeys, settingItem.Key)
                ElseIf bewowItem.ParentKeys.Any() Then
                    '配線をグループ化オブジェクトの子とする
                    Dim beforeManager As CentralControllerImage = Me(bewowItem.ParentKeys(0))
                    ' The item is inserted between bewowItem and that image's first parent, and
                    ' the parent's children are replaced by this item alone.
                    Dim afterParent As CentralControllerImage = bewowItem
                    beforeManager.ChildKeys.Clear()
                    AddUniquekey(beforeManager.ChildKeys, settingItem.Key)
                    settingItem.ParentKeys.Clear()
                    AddUniquekey(settingItem.ParentKeys, beforeManager.Key)
                    AddUniquekey(settingItem.ChildKeys, afterParent.Key)
                    afterParent.ParentKeys.Clear()
                    AddUniquekey(afterParent.ParentKeys, settingItem.Key)
                Else
                    ''移動するオブジェクトの子とする
                    Dim afterParent As CentralControllerImage = bewowItem
                    ' With no parent, bewowItem simply gets the item as its only parent.
                    AddUniquekey(settingItem.ChildKeys, afterParent.Key)
                    afterParent.ParentKeys.Clear()
                    AddUniquekey(afterParent.ParentKeys, settingItem.Key)
                End If
            Else
                '下の受信機を上に移動しグループ化行列に移動
                Dim beforeManager As CentralControllerImage = Nothing
                Dim afterParent As CentralControllerImage = Nothing
                ' With no IsManager image outside the group, the anchor is the IsManager image
                ' line-set to this group with the largest Pin.Y.
                afterParent = Me.Where(Function(item) item.GroupKeyLineSetting IsNot Nothing AndAlso item.GroupKeyLineSetting.Value = group.Key AndAlso item.IsManager).OrderByDescending(Function(item) item.ImageShape.Pin.Y).FirstOrDefault
                If afterParent IsNot Nothing Then
                    ' The keys are copied into a new list first because afterParent.ChildKeys is
                    ' edited in the loop. The item then takes over those children and becomes
                    ' afterParent's child.
                    Dim childKeys As List(Of Integer) = New List(Of Integer)
                    childKeys.AddRange(afterParent.ChildKeys)
                    For Each child As Integer In childKeys
                        Dim item As CentralControllerImage = Me(child)
                        RemoveUniquekey(afterParent.ChildKeys, child)
                        RemoveUniquekey(item.ParentKeys, afterParent.Key)
                        AddUniquekey(item.ParentKeys, settingItem.Key)
                        AddUniquekey(settingItem.ChildKeys, child)
                    Next
                    AddUniquekey(settingItem.ParentKeys, afterParent.Key)
                    AddUniquekey(afterParent.ChildKeys, settingItem.Key)
                Else
                    afterParent = Me.Where(Function(item) item.GroupKeyLineSetting IsNot Nothing AndAlso item.GroupKeyLineSetting.Value = group.Key AndAlso item.IsManager).OrderByDescending(Function(item) item.ImageShape.Pin.Y).ThenBy(Function(item) item.ImageShape.Pin.X).FirstOrDefault
                    If afterParent IsNot Nothing Then
                        settingItem.ParentKeys.Clear()
                        afterParent.ParentKeys.Clear()
                        AddUniquekey(afterParent.ParentKeys, settingItem.Key)
                        AddUniquekey(settingItem.ChildKeys, afterParent.Key)
                    End If
                End If
            End If
        End If
        ' The previous GroupKey is kept in GroupKeyLineSetting before GroupKey is overwritten.
        ' That stored value is what the early exits and GroupLineSettingChange compare against.
        settingItem.GroupKeyLineSetting = settingItem.GroupKey
        settingItem.GroupKey = group.Key
        ' Only X moves, to the base X derived from group.MinX. Pin.Y is kept, so the vertical
        ' order used by the searches above still holds.
        settingItem.ImageShape.Pin = New SdoPoint(getThumbnailBaseX(group.MinX), settingItem.ImageShape.Pin.Y)
        settingItem.ImageShape.Refresh()
        settingItem.SetGroupKey(settingItem.Rank, group.Key)
    End Sub

    ''' <summary>
    ''' Adds the value only when it is absent, so key lists never gain a duplicate through this
    ''' helper.
    ''' </summary>
    Private Sub AddUniquekey(ByRef keys As List(Of Integer), value As Integer)
        If Not keys.Contains(value) Then
            keys.Add(value)
        End If
    End Sub

    ''' <summary>
    ''' Removes the value only when present, and an absent key is ignored.
    ''' </summary>
    Private Sub RemoveUniquekey(ByRef keys As List(Of Integer), value As Integer)
        If keys.Contains(value) Then
            keys.Remove(value)
        End If
    End Sub

    ''' <summary>
    ''' ライン設定解除する
    ''' </summary>
    ''' <param name="key"></param>
    ''' <remarks></remarks>
    Public Sub LineUnSetting(key As Integer)
        ' The lookup is by controller key, and an unknown key leaves everything unchanged.
        Dim item As CentralControllerImage
        item = SearchControllerKey(key)
        If item Is Nothing Then Exit Sub

        ' Only the origin record is cleared. GroupKey, links and position stay as LineSetting left
        ' them, and the first early exit in LineSetting stops matching this image.
        If item.GroupKeyLineSetting IsNot Nothing AndAlso item.GroupKeyLineSetting IsNot Nothing Then
            item.GroupKeyLineSetting = Nothing
        End If
    End Sub

    ''' <summary>
    ''' グルーピング解除範囲エリアフィルタ
    ''' </summary>
    ''' <param name="beforeGroupKey"></param>
    ''' <param name="afterGroupKey"></param>
    ''' <remarks></remarks>
    Public Sub GroupLineSettingChange(beforeGroupKey As Integer, afterGroupKey As Integer)
        ' Every image whose origin equals beforeGroupKey has that origin renamed to afterGroupKey.
        For Each item As CentralControllerImage In Me
            If item.GroupKeyLineSetting IsNot Nothing AndAlso item.GroupKeyLineSetting IsNot Nothing Then
                If item.GroupKeyLineSetting.Value = beforeGroupKey Then
                    item.GroupKeyLineSetting = afterGroupKey
                End If
                ' An origin equal to the image's current GroupKey is dropped, whether it was just
                ' renamed or already equal. For example, GroupKey 5 with origin 3 and a change
                ' from 3 to 5 ends with no origin. CInt is reached only after the null check.
                If item.GroupKey = CInt(item.GroupKeyLineSetting) Then
                    item.GroupKeyLineSetting = Nothing
                End If
            End If
        Next
    End Sub

    Public Function CheckExistsManagerGroup(groupKey As Integer, Optional shape As SdoShape = Nothing) As Boolean

        For Each shapeC As CentralControllerImage In Me
            ' The image whose shape key matches shape is skipped, so a shape can ask whether
            ' another IsManager image is in the group. When shape is Nothing, no image is skipped.
            If shape IsNot Nothing AndAlso shapeC.ImageShape.Key = shape.Key Then

            Else
                If shapeC.GroupKey = groupKey AndAlso shapeC.IsManager Then
                    Return True
                End If
            End If
        Next

        Return False

    End Function

    ''' <summary>
    ''' Counts the IsManager images whose GroupKey equals groupKey, and returns zero when there are
    ''' none.
    ''' </summary>
    Public Function CheckManagerCount(groupKey As Integer) As Integer

        Dim count As Integer = 0
        For Each shapeC As CentralControllerImage In Me
            If shapeC.GroupKey = groupKey AndAlso shapeC.IsManager Then
                count += 1
            End If
        Next
        Return count

    End Function

    Public Sub AddJoinRs485(connectItemKey As List(Of Integer))
        Dim joinRs485 As Integer? = Nothing
        ' The join number of the first listed key that already has one is reused. Other listed
        ' keys are moved into it, while unlisted keys keep their numbers, so 7→1 and 9→2 with both
        ' listed gives both 1.
        For Each key As Integer In connectItemKey
            If _joinRs485Setting.ContainsKey(key) Then
                joinRs485 = _joinRs485Setting(key)
                Exit For
            End If
        Next
        If joinRs485 Is Nothing Then
            ' No listed key is joined yet, including when the list is empty, so a new join number
            ' is requested.
            joinRs485 = getJoinRs485NewGroup()
        End If
        For Each key As Integer In connectItemKey
            If _joinRs485Setting.ContainsKey(key) Then
                _joinRs485Setting(key) = joinRs485.Value
            Else
                _joinRs485Setting.Add(key, joinRs485.Value)
            End If
        Next
        ' Addresses are recomputed only after every listed key holds the shared number.
        SetRelayIFAutoAddress()
    End Sub

    Public Sub RemoveJoinRs485(connectItemKey As Integer)
        Dim delKeys As List(Of Integer) = New List(Of Integer)
        Dim groupKey As Integer = 0
        ' Removing one key removes its whole join: every key sharing its number is dropped. An
        ' unknown key does nothing.
        If _joinRs485Setting.ContainsKey(connectItemKey) Then
            groupKey = _joinRs485Setting(connectItemKey)
            delKeys.Clear()
            ' Keys are gathered first because the dictionary cannot be changed while it is being
            ' enumerated.
            For Each item As KeyValuePair(Of Integer, Integer) In _joinRs485Setting
                If item.Value = groupKey Then
                    delKeys.Add(item.Key)
                End If
            Next
            For Each item As Integer In delKeys
                _joinRs485Setting.Remove(item)
            Next
        End If
    End Sub

End Class
