' Keeps thumbnail groups (_thumbnailGroups) and controller images (_controllerImages) consistent
' on a drawing page, through shared queries and instance event handlers. The shared functions read
' the single _instance and return a neutral default when it or either collection is Nothing. They
' match controllers to groups by GroupKey or by GroupKeyLineSetting. The handlers react to
' thumbnail removal, moving, grouping, ungrouping, deletion and drag-over. Those that change
' layout first update the groups, then move or remove the controllers of changed or vanished
' groups, then redraw wiring decorations and call RefreshDraw.
Imports Belnedex.DrawingObjects

Partial Public Class CentralControl


#Region " 旧型管理コントローラーの台数"

    ''' <summary>
    ''' 旧型管理コントローラーの台数
    ''' </summary>
    ''' <param name="groupKey"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetOldCentralControllerCount(ByVal groupKey As Integer) As Integer
        ' The count stays 0 when there is no instance or either collection is Nothing.
        GetOldCentralControllerCount = 0

        If CentralControl._instance Is Nothing Then
            Exit Function
        End If

        If CentralControl._instance._thumbnailGroups Is Nothing OrElse CentralControl._instance._controllerImages Is Nothing Then
            Exit Function
        End If

        For Each controllerImage As CentralControllerImage In CentralControl._instance._controllerImages

            If controllerImage.GroupKey <> groupKey Then
                Continue For
            End If

            ' Counts group members whose AgeNumber is neither TypeNew nor OutScope. Example: a
            ' group with one TypeNew, one OutScope and two other controllers gives 2.
            Select Case controllerImage.Master.AgeNumber
                Case AgeNumber.TypeNew, AgeNumber.OutScope

                Case Else
                    GetOldCentralControllerCount += 1
            End Select
        Next
    End Function

    ''' <summary>
    ''' CentralControlに所属しているコントローラーのアイテム種別に関して返す
    ''' </summary>
    ''' <param name="cci"></param>
    ''' <returns></returns>
    Public Shared Function GetTCCLineAgeNumberBelongCentralControl(ByVal cci As CentralControllerImage) As AgeNumber

        ' Falls back to TypeNew when there is no instance or no collections to inspect.
        If CentralControl._instance Is Nothing Then
            Return AgeNumber.TypeNew
        End If

        If CentralControl._instance._thumbnailGroups Is Nothing _
           OrElse CentralControl._instance._controllerImages Is Nothing Then
            Return AgeNumber.TypeNew
        End If

        ' These flags record which kinds appear among the controllers that share cci's group;
        ' OutScope controllers set neither flag.
        Dim isNew As Boolean = False
        Dim isOld As Boolean = False

        For Each controllerImage As CentralControllerImage In CentralControl._instance._controllerImages

            If controllerImage.GroupKey <> cci.GroupKey Then
                '異なるグループの場合はスキップ
                Continue For
            End If


            Select Case controllerImage.Master.AgeNumber
                Case AgeNumber.OutScope

                Case AgeNumber.TypeNew
                    isNew = True

                Case Else
                    isOld = True
            End Select

        Next


        ' Any controller that is neither TypeNew nor OutScope makes the result Mixed0and1, whether
        ' or not TypeNew ones are also present. A group holding only TypeNew or OutScope
        ' controllers, or none at all, yields TypeNew.
        If isNew AndAlso isOld Then
            Return AgeNumber.Mixed0and1

        ElseIf isOld Then
            Return AgeNumber.Mixed0and1

        Else
            Return AgeNumber.TypeNew
        End If


    End Function


#End Region

    ''' <summary>
    ''' TubingSystem に所属している管理コントローラー情報を取得
    ''' </summary>
    ''' <param name="tsKey"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetCentralControllerListAttachedTubingSystem(ByVal tsKey As Integer, Optional ByVal addLine2 As Boolean = False) As List(Of CentralControllerImage)
        ' groupKey stays -1 until a thumbnail group lists tsKey among its TubingSystemKeys; with
        ' no match, -1 is passed on to the lookups below.
        Dim groupKey As Integer = -1
        Dim resultList As New List(Of CentralControllerImage)

        If CentralControl._instance Is Nothing Then
            Return resultList
        End If

        If CentralControl._instance._thumbnailGroups Is Nothing OrElse _
           CentralControl._instance._controllerImages Is Nothing Then
            Return resultList
        End If

        For Each group As ThumbnailImageGroup In CentralControl._instance._thumbnailGroups

            If group.TubingSystemKeys IsNot Nothing Then

                For Each strTsKey As String In group.TubingSystemKeys

                    ' IsNumeric screens out non-numeric keys before Integer.Parse, so those keys
                    ' are skipped instead of throwing.
                    If IsNumeric(strTsKey) AndAlso Integer.Parse(strTsKey) = tsKey Then

                        groupKey = group.Key

                        Exit For
                    End If
                Next

            End If

            ' Exit For above only leaves the inner loop; this check stops the outer loop at the
            ' first group whose keys contain tsKey, in collection order.
            If groupKey >= 0 Then
                Exit For
            End If

        Next


        '管理コントローラー一覧を設定
        If addLine2 Then
            ' With addLine2, the group's own controllers are taken first. Each of them with a
            ' GroupKeyLineSetting then pulls in that other group's controllers, skipping ones
            ' already listed. Example: group 3 holds A and B, and B points to 7; the result is A,
            ' B, then group 7's controllers not already listed.
            Dim conts0_1 As List(Of CentralControllerImage) = CentralControl._instance._controllerImages.GetControllers(groupKey)

            If conts0_1.Any() Then
                '0か1系は0か１系のみの検索

                resultList.AddRange(conts0_1)

                For Each cci0_1 As CentralControllerImage In conts0_1

                    If cci0_1.GroupKeyLineSetting.HasValue Then

                        '２系の設定があれば
                        If cci0_1.GroupKeyLineSetting.HasValue Then

                            Dim conts2 As List(Of CentralControllerImage) = _
                                CentralControl._instance._controllerImages.GetControllers(cci0_1.GroupKeyLineSetting.Value)

                            If conts2.Any() Then

                                ' ToList fixes the filtered set against resultList as it stands
                                ' before this AddRange.
                                resultList.AddRange(conts2.Where(Function(item) Not resultList.Contains(item)).ToList())
                            End If
                        End If
                    End If

                Next

            Else
                '2系の場合は該当管理コントローラの0か１系を探す

                Dim tccs As IEnumerable(Of CentralControllerImage) = _
                    CentralControl._instance._controllerImages.Where(Function(item) _
                    item.GroupKeyLineSetting.HasValue AndAlso _
                    item.GroupKeyLineSetting.Value = groupKey)


                ' When the group has no controllers of its own, the controllers whose
                ' GroupKeyLineSetting points at it are taken. For each of them that sits in
                ' another group, that group's remaining controllers are appended without
                ' duplicates. tccs is deferred and re-run by Any, AddRange and the loop; it reads
                ' only _controllerImages, which this method does not change.
                If tccs.Any() Then
                    resultList.AddRange(tccs)

                    For Each tcc As CentralControllerImage In tccs
                        If tcc.GroupKey <> groupKey Then

                            Dim tccList As List(Of CentralControllerImage) = _
                                CentralControl._instance._controllerImages.GetControllers(tcc.GroupKey)

                            If tccList.Any() Then
                                resultList.AddRange(tccList.Where(Function(item) Not resultList.Contains(item)).ToList())
                            End If
                        End If
                    Next


                End If

            End If
        Else

            ' Without addLine2, a single pass takes controllers whose GroupKey matches and those
            ' whose GroupKeyLineSetting names the group. A controller matching both ways is added
            ' twice.
            For Each item As CentralControllerImage In CentralControl._instance._controllerImages
                If item.GroupKey = groupKey Then
                    resultList.Add(item)
                End If

                If item.GroupKeyLineSetting.HasValue Then

                    '２系の設定があれば
                    If item.GroupKeyLineSetting.HasValue AndAlso _
                       groupKey = item.GroupKeyLineSetting.Value Then
                        resultList.Add(item)
                    End If
                End If

            Next

        End If

        ' The list is empty when there is no instance, no collections or no matching controller.
        Return resultList

    End Function

    ''' <summary>
    ''' Collects integer keys from the group's TubingSystemKeys entries that start with
    ''' _thumbnailHeatExchangerTagKey, once the tag is removed. For example, an entry made of the
    ''' tag followed by 12 yields 12. The function returns an empty list when the instance, the
    ''' collections, the group or its key list is missing.
    ''' </summary>
    Public Shared Function GetVentilatorKeyListBelongCentralController(ByVal groupKey As Integer) As List(Of Integer)

        '空リスト
        GetVentilatorKeyListBelongCentralController = New List(Of Integer)

        '管理コントローラ集合が無い場合
        If CentralControl._instance Is Nothing Then
            Exit Function
        End If

        '管理コントローラクラス内にグループコレクションかグラフィック作成コレクションが無い場合
        If CentralControl._instance._thumbnailGroups Is Nothing OrElse _
           CentralControl._instance._controllerImages Is Nothing Then
            Exit Function
        End If

        '指定された管理コントローラグループが取得できない場合
        Dim imageGroup As ThumbnailImageGroup = _
            CentralControl._instance._thumbnailGroups(groupKey)
        ' A group that comes back Nothing, or one without a key list, ends the function with the
        ' empty list.
        If imageGroup Is Nothing OrElse _
           imageGroup.TubingSystemKeys Is Nothing Then
            Exit Function
        End If

        '熱交の要素を抽出
        Dim vliStrings As IEnumerable(Of String) = _
            imageGroup.TubingSystemKeys.Where(Function(item) _
                item.StartsWith(_thumbnailHeatExchangerTagKey))

        For Each thumbnailTubingSystemKey As String In vliStrings
            Dim thumbnailTubingSystemIntKey As Integer = 0
            ' Replace removes every occurrence of the tag, not only the prefix; TryParse then
            ' drops any remainder that is not an integer.
            If Integer.TryParse(thumbnailTubingSystemKey.Replace(_thumbnailHeatExchangerTagKey, ""), thumbnailTubingSystemIntKey) Then
                '空リストに追加
                Call GetVentilatorKeyListBelongCentralController.Add(thumbnailTubingSystemIntKey)
            End If
        Next

    End Function

    ''' <summary>
    ''' Redraws in a fixed order. Group lines are reset on _thumbnailGroups before DrawLine receives
    ''' those same groups for the controller communication lines, and thumbnail lines are drawn
    ''' last.
    ''' </summary>
    Public Sub RefreshDraw()
        'グループ線を再設定する
        Call Me._thumbnailGroups.ReplacGroupControllers()

        '管理コントローラー間通信線を再設定
        Call Me._controllerImages.DrawLine(Me._thumbnailGroups, -1)

        'サムネイル間通信線を描画し直す
        Call Me._thumbnailGroups.DrawLines()

    End Sub

    ''' <summary>
    ''' 管理コントローラーの集合体にサムネイルを追加する
    ''' </summary>
    ''' <param name="shape"></param>
    Public Sub AddThumbnailGroup(ByRef shape As Belnedex.DrawingObjects.SdoImageShape)
        ' Only adds the group; nothing is redrawn here.
        Call Me._thumbnailGroups.AddGroup(shape)

    End Sub

    ''' <summary>
    ''' 管理コントローラのから、指定されたシェイプを除去する
    ''' </summary>
    ''' <param name="shape">削除したいシェイプ</param>
    Public Sub RemoveThumbnail(ByRef shape As Belnedex.DrawingObjects.SdoImageShape)
        '削除前の各グループの最小X座標
        Dim dicMinX As New Dictionary(Of Integer, Integer)
        ' Every group's MinX is recorded before removal, so groups whose left edge shifts can be
        ' detected afterwards.
        For Each imgGroup As ThumbnailImageGroup In Me._thumbnailGroups
            dicMinX.Add(imgGroup.Key, imgGroup.MinX)
        Next

        '削除するサムネイルは?
        Dim thumb As ThumbnailImage = Me._thumbnailGroups.FindThumbnailImage(shape)
        ' A shape that is not a thumbnail, or a thumbnail without a group, is ignored and nothing
        ' is redrawn.
        If Not thumb Is Nothing Then
            If Not thumb.group Is Nothing Then
                ' The key is read before removal because afterwards the group may no longer exist,
                ' and its controllers must then be removed by key.
                Dim gKey As Integer = thumb.group.Key
                'サムネイルグループから指定されたサムネイルシェイプを削除する
                Call Me._thumbnailGroups.RemoveThumbnail(shape)

                'サムネイルグループコレクションに存在しない場合はコントローラーを削除する
                If Not Me._thumbnailGroups.Contains(gKey) Then
                    Call Me._controllerImages.RemoveControllers(gKey)
                End If

                For Each tisg As ThumbnailImageGroup In Me._thumbnailGroups

                    ' Only groups whose MinX changed have their controllers shifted. The second
                    ' argument works out to the old MinX: with old 400 and new 200 it is 200 +
                    ' (400 − 200) = 400, and the move is from 400 to 200.
                    If dicMinX.Item(tisg.Key) <> tisg.MinX Then
                        Me._controllerImages.MoveHorizonGroup(tisg.Key, _
                                                              tisg.MinX + (dicMinX.Item(tisg.Key) - tisg.MinX), _
                                                              tisg.MinX, tisg.Items.Count, False, False)
                    End If
                Next

                'グループ線を再設定する
                '管理コントローラー間通信線を再設定
                'サムネイル間通信線を描画し直す
                Call Me.RefreshDraw()

            End If
        End If

    End Sub

    ''' <summary>
    ''' 管理コントローラーのシェイプが移動中の場合
    ''' </summary>
    ''' <param name="shape"></param>
    ''' <param name="beforePin"></param>
    ''' <param name="afterPin"></param>
    ''' <param name="e"></param>
    Public Sub ShapeMoving(ByVal shape As Belnedex.DrawingObjects.SdoImageShape, _
                           ByVal beforePin As Belnedex.DrawingObjects.SdoPoint, ByVal afterPin As Belnedex.DrawingObjects.SdoPoint, _
                           ByVal e As Belnedex.DrawingObjects.SdoOffsetCancelShapesEventArgs, _
                           ByVal dragState As ThumbnailImageGroups.DragState)

        '移動したシェイプがサムネイルの場合
        Dim thumbImage As ThumbnailImage = Me._thumbnailGroups.FindThumbnailImage(shape)
        ' A moved thumbnail is repositioned by MoveThumbnailImage. Any other shape is handled as a
        ' possible controller drop below.
        If Not thumbImage Is Nothing Then
            ' The original group key is captured before the move, so the code can tell afterwards
            ' whether that group still exists.
            Dim moveGroupKey As Integer = thumbImage.group.Key
            Dim X As Double = CInt(thumbImage.X / 200) * 200
            Dim move As Boolean = False
            Dim minMoveX As Double = Me._thumbnailGroups.MoveThumbnailImage(shape, move, _controllerImages, dragState)
            ' The thumbnail is looked up again after the move, and its current group is used from
            ' here on.
            thumbImage = Me._thumbnailGroups.FindThumbnailImage(shape)

            'サムネイル展開エリアグループの変更
            If Not Me._thumbnailGroups.Where(Function(item) item.Key = moveGroupKey).Any Then
                ' Controllers are adjusted only when the original group is gone. First the
                ' interface row is placed relative to the largest MaxX among the remaining groups.
                Call Me._controllerImages.MoveObjectInterfaceHorizonInitial(Me._thumbnailGroups.Max(Function(item) item.MaxX))

                If Not thumbImage Is Nothing AndAlso Not thumbImage.group Is Nothing Then
                    '管理コントローラー左移動された場合
                    If move Then
                        ' When move is True, the new group's controllers follow the thumbnail from
                        ' beforePin.X to afterPin.X and the old group's controllers are removed.
                        ' GroupLineSettingChange then receives the old and new group keys.
                        Call Me._controllerImages.MoveHorizonGroupMerged(thumbImage, beforePin.X, afterPin.X, thumbImage.group.Items.Count, False)
                        Call Me._controllerImages.RemoveControllers(moveGroupKey)
                        Call Me._controllerImages.GroupLineSettingChange(moveGroupKey, thumbImage.group.Key)
                    Else '管理コントローラー右に移動された場合
                        ' Otherwise the new group's controllers are shifted from MinX minus
                        ' minMoveX to MinX.
                        Call Me._controllerImages.MoveHorizonGroup(thumbImage.group.Key, (thumbImage.group.MinX - minMoveX), thumbImage.group.MinX, thumbImage.group.Items.Count, False, True)
                    End If
                End If
            End If
        Else

            ' isSetFlag records whether a controller drop was accepted; any other non-thumbnail
            ' move is reverted.
            Dim isSetFlag As Boolean = False

            '中央制御への設定
            If Not shape Is Nothing AndAlso TypeOf shape.Tag Is FixedCentralController Then
                '制御グループは？
                Dim thumbGroup As ThumbnailImageGroup = _
                    Me._thumbnailGroups.GetGroup(afterPin)

                ' The drop point afterPin must fall inside a thumbnail group. LineSetting receives
                ' both pins, the shape, that group and the largest MaxX of all groups.
                If Not thumbGroup Is Nothing Then
                    'マルチコントローラーか？
                    Call Me._controllerImages.LineSetting(beforePin, afterPin, shape, thumbGroup, _
                                                          Me._thumbnailGroups.Max(Function(item) item.MaxX))
                    isSetFlag = True
                End If
            End If


            If Not isSetFlag Then
                'シェイプを貼付けた位置を元に戻す
                shape.Pin = beforePin
                ' Restoring Pin and setting e.Cancel undo the move. Cancel also skips the wiring
                ' redraw below, while RefreshDraw still runs.
                e.Cancel = True
            End If

        End If

        If Not e.Cancel Then

            ' Wiring decorations are redrawn only for sibling tubing systems whose Text is exactly
            ' "Ventilators" or "ERV".
            Dim lvItems As IEnumerable(Of TubingSystem) = _
                Me._instance._thumbnailGroups.TubingSystem.OwnerCollection.Where(Function(ts) ts.Text = "Ventilators" OrElse ts.Text = "ERV")

            For Each lvItem As TubingSystem In lvItems
                Call lvItem.DrawWiringDecoration(False)
            Next

        End If

        'グループ線を再設定する
        '管理コントローラー間通信線を再設定
        'サムネイル間通信線を描画し直す
        Call Me.RefreshDraw()

    End Sub

    ''' <summary>
    ''' Merges the selected thumbnails into one group. With two or more, they are ordered by BeforeX
    ''' and each one after the first is assigned to the first one's group. Controllers of source
    ''' groups that vanished are then removed, and wiring, lines and the page are redrawn. A
    ''' selection holding fewer than two thumbnails changes nothing.
    ''' </summary>
    Public Sub ThumbnailImageGroupSet(ByVal activeActionShapes As SdoShapeCollection)
        Dim lst As New List(Of ThumbnailImage)
        For Each shape As Belnedex.DrawingObjects.SdoShape In activeActionShapes

            If TypeOf shape Is Belnedex.DrawingObjects.SdoImageShape Then

                Dim thumbimage As ThumbnailImage = Me._thumbnailGroups.FindThumbnailImage(shape)

                If Not thumbimage Is Nothing Then
                    lst.Add(thumbimage)
                End If
            End If
        Next

        'プロジェクトを元のグループに設定する
        If lst.Count > 1 Then
            ' Example: thumbnails with BeforeX 600, 200 and 400 in groups 3, 1 and 2 are ordered
            ' 200, 400, 600. Keys 2 and 3 are recorded, and both thumbnails join group 1.
            Dim orderList As List(Of ThumbnailImage) = lst.OrderBy(Function(item) item.BeforeX).ToList
            Dim firstSet As ThumbnailImageGroup = orderList.Item(0).group
            ' Holds the source group keys without duplicates; they are checked only after all
            ' thumbnails have moved.
            Dim lineSetList As New List(Of Integer)

            For i As Integer = 1 To orderList.Count - 1
                If Not lineSetList.Contains(orderList.Item(i).group.Key) Then
                    lineSetList.Add(orderList.Item(i).group.Key)
                End If

                Call Me._thumbnailGroups.SetGroup((orderList.Item(i)), firstSet)

            Next

            For Each lineSettingGroup As Integer In lineSetList
                ' Only source groups that no longer exist lose their controllers; groups that
                ' still exist keep theirs.
                If Not Me._thumbnailGroups.Contains(lineSettingGroup) Then
                    Call Me._controllerImages.RemoveControllers(lineSettingGroup)
                End If
            Next

            '全てのグループの制御線を再設定する

            'プロジェクトに所属している全グループ線を描画し直す
            Dim lvItems As IEnumerable(Of TubingSystem) = _
                Me._thumbnailGroups.TubingSystem.OwnerCollection.Where(Function(ts) ts.Text = "Ventilators" OrElse ts.Text = "ERV")

            For Each lvItem As TubingSystem In lvItems
                Call lvItem.DrawWiringDecoration(False)
            Next

            Call Me.RefreshDraw()

            ' The page is drawn last, after all line updates are done.
            Me._thumbnailGroups.TubingSystem.SdoPage.Draw()

        End If
    End Sub

    ''' <summary>
    ''' Returns each selected thumbnail to its own group through GroupReset. It then calls
    ''' RemoveTCCLineAdrsItems for one controller of the former group. Wiring, lines and the page
    ''' are redrawn once for the whole selection.
    ''' </summary>
    Public Sub ThumbnailImageGroupReset(ByVal activeActionShapes As SdoShapeCollection)
        For Each shape As Belnedex.DrawingObjects.SdoShape In activeActionShapes
            If shape.ShapeType = Belnedex.DrawingObjects.SdoShapeTypes.イメージ Then
                Dim thmbnailIMage As ThumbnailImage = Me._thumbnailGroups.FindThumbnailImage(shape)
                If Not thmbnailIMage Is Nothing Then
                    ' tccQuery is deferred and runs again at Any and FirstOrDefault after
                    ' GroupReset. It therefore sees _controllerImages as GroupReset left it, while
                    ' the captured groupKey keeps the pre-reset key.
                    Dim groupKey As Integer = thmbnailIMage.group.Key
                    ' First choice: manager controllers of the group whose Master.OutObj1 is
                    ' Nothing.
                    Dim tccQuery As IEnumerable(Of CentralControllerImage) = _
                        Me.ControllerImages.Where(Function(item) item.GroupKey = groupKey AndAlso _
                            item.IsManager AndAlso item.Master.OutObj1 Is Nothing)

                    If Not tccQuery.Any Then
                        ' Fallback: any manager or schedule timer in the group.
                        tccQuery = Me.ControllerImages.Where(Function(item) item.GroupKey = groupKey AndAlso (item.IsManager OrElse item.IsScheduleTimer))
                    End If

                    'プロジェクトを元のグループに設定する
                    Me._thumbnailGroups.GroupReset(thmbnailIMage, Me._controllerImages)
                    If tccQuery.Any() Then
                        ' Only the first match is passed on.
                        Call Me.RemoveTCCLineAdrsItems(tccQuery.FirstOrDefault, thmbnailIMage)
                    End If

                End If
            End If
        Next

        'プロジェクトに所属している全グループ線を描画し直す
        Dim lvItems As IEnumerable(Of TubingSystem) = _
            Me._thumbnailGroups.TubingSystem.OwnerCollection.Where(Function(ts) ts.Text = "Ventilators" OrElse ts.Text = "ERV")

        For Each lvItem As TubingSystem In lvItems
            Call lvItem.DrawWiringDecoration(False)
        Next

        'グループ線を再設定する
        '管理コントローラー間通信線を再設定
        'サムネイル間通信線を描画し直す
        Call Me.RefreshDraw()

        ' The page is drawn after all line updates, as in ThumbnailImageGroupSet.
        Me._thumbnailGroups.TubingSystem.SdoPage.Draw()

    End Sub

    ''' <summary>
    ''' Filters a pending deletion. Image shapes on layer 12 that map to a deletable controller
    ''' image are removed from the controller collection, using a rule chosen by controller kind,
    ''' and are kept in e.ShapeList. Every other shape is taken out of e.ShapeList. Afterwards the
    ''' canvas block count is set, wiring and lines are redrawn and the vertical scroll is reset.
    ''' </summary>
    Public Sub ShapeDeleting(ByVal sender As Object, ByVal e As Belnedex.DrawingObjects.SdoCancelShapesEventArgs)

        Dim byTubingSystemtype As Integer = 0

        ' The loop runs backwards because shapes are removed from e.ShapeList inside it; a forward
        ' loop would skip the element after each removal.
        For i As Integer = e.ShapeList.Count - 1 To 0 Step -1
            Dim shape As Belnedex.DrawingObjects.SdoShape = e.ShapeList(i)

            Select Case shape.ShapeType
                Case Belnedex.DrawingObjects.SdoShapeTypes.イメージ
                    'イメージシェイプが管理コントローラーだった場合

                    If shape.LayerKey = 12 Then
                        Dim ccimg As CentralControllerImage = _controllerImages.SearchControllerImageKey(shape.Key)
                        ' The image must be found, still be contained under its key and be marked
                        ' IsDelete; otherwise the shape falls through and is removed from the
                        ' list.
                        If Not ccimg Is Nothing AndAlso _
                           _controllerImages.Contains(ccimg.Key) AndAlso ccimg.IsDelete Then

                            'スケジュールタイマーの場合はコントローラーごと削除
                            If ccimg.IsScheduleTimer OrElse ccimg.IsController Then
                                _controllerImages.RemoveControllerInter(ccimg.Key, True)
                            ElseIf ccimg.IsInterfaceDrawHorizon Then
                                _controllerImages.RemoveControllerHorizonInter(ccimg.Key)
                            ElseIf ccimg.IsManager AndAlso ccimg.Master.OutObj1 Is Nothing Then
                                _controllerImages.RemoveControllerChilds(ccimg.Key)
                                _controllerImages.RemoveController(ccimg.Key, False, True)
                            ElseIf ccimg.IsManager AndAlso ccimg.Master.OutObj1 IsNot Nothing Then

                                _controllerImages.RemoveControllerChilds(ccimg.Key)

                                ' The second argument to RemoveController follows the group's
                                ' manager count. Example: a count of 2 passes False, while a count
                                ' of 1 passes True.
                                If _controllerImages.CheckManagerCount(ccimg.GroupKey) > 1 Then
                                    '外に存在していれば
                                    '実体だけを消す
                                    _controllerImages.RemoveController(ccimg.Key, False, True)

                                Else
                                    '外に存在していなければ
                                    'コントローラごと消す
                                    _controllerImages.RemoveController(ccimg.Key, True, True)
                                End If

                            Else
                                _controllerImages.RemoveController(ccimg.Key, True, True)
                            End If

                            ' Continue For keeps this shape in e.ShapeList.
                            Continue For
                        End If
                    End If
            End Select


            '共通アンドゥー処理から除く
            e.ShapeList.Remove(shape)

        Next

        Dim _tubeSystem As TubingSystem = Me._instance._thumbnailGroups.TubingSystem
        _tubeSystem.CanvasBlockCount_Y = 9


        Dim lvItems As IEnumerable(Of TubingSystem) = _
            Me._thumbnailGroups.TubingSystem.OwnerCollection.Where(Function(ts) ts.Text = "Ventilators" OrElse ts.Text = "ERV")


        For Each lvItem As TubingSystem In lvItems
            ' _tubeSystem is reassigned inside the loop. The scroll reset below therefore applies
            ' to the last matching tubing system, or to the thumbnail groups' system when none
            ' match.
            _tubeSystem = DirectCast(lvItem, TubingSystem)
            Call _tubeSystem.DrawWiringDecoration(False)
        Next

        'グループ線を再設定する
        '管理コントローラー間通信線を再設定
        'サムネイル間通信線を描画し直す
        Call Me.RefreshDraw()

        Call _tubeSystem.SdoPage.SetWindowVScrollBarScroll(0)


    End Sub

    ''' <summary>
    ''' Sets dragDropEffects to Move only for a multi-controller list item that can be placed. The
    ''' drop point must lie inside a thumbnail group or on an existing controller shape outside any
    ''' group, and CanDropToolBoxItem must agree where it is consulted. Every other case gives None.
    ''' </summary>
    Public Sub DragOver(ByVal lvi As System.Windows.Forms.ListViewItem, ByVal sdoPoint As Belnedex.DrawingObjects.SdoPoint, ByRef dragDropEffects As System.Windows.Forms.DragDropEffects)

        'マルチコントローラー以外の場合は
        '中央制御管理に、追加できない
        If GetObjectType(lvi.Tag) <> ObjectTypeKeys.マルチコントローラ Then
            dragDropEffects = System.Windows.Forms.DragDropEffects.None
            Return
        End If

        '合格フラグ
        Dim okToDrop As Boolean = False
        'マルチコントローラーが枠内にいるかどうか
        Dim hit As Boolean = False

        Dim sc As FixedCentralController = TryCast(lvi.Tag, FixedCentralController)

        '全てのサムネイルグループについて
        For Each group As ThumbnailImageGroup In Me._thumbnailGroups

            '枠内か？
            If group.isHit(sdoPoint) Then
                hit = True
                okToDrop = True

                ' Inside a group, interface-type controllers are refused outright, and the loop
                ' stops at the first group that is hit.
                If CentralControllerImage.CheckControllerType(sc.Key) = CONTROLLER_TYPE_ENUM.Interfaces Then

                    okToDrop = False
                    Exit For

                End If

                ' A group without controllers accepts the drop; a group that has some defers to
                ' CanDropToolBoxItem.
                If Me._controllerImages.Where(Function(cci) cci.GroupKey = group.Key).Any Then
                    'システムが追加モードかどうか
                    '切り替えられない場合は
                    okToDrop = Me._controllerImages.CanDropToolBoxItem(sc, group.Key, sdoPoint)
                End If

                Exit For
            End If
        Next

        ' Outside every group, the point is tested against controller shapes. Hitting one that
        ' maps to a controller image asks CanDropToolBoxItem about that controller's group.
        If Not hit Then
            'グループの外の場合、管理コントローラーのイメージシェイプがあるかどうか？
            Dim contImageShape As Belnedex.DrawingObjects.SdoImageShape = Me._controllerImages.SearchController(sdoPoint)

            If Not contImageShape Is Nothing Then
                '実体がTCCか？

                Dim tcc As CentralControllerImage = Me._controllerImages.SearchControllerImageKey(contImageShape.Key)
                If Not tcc Is Nothing Then
                    okToDrop = Me._controllerImages.CanDropToolBoxItem(sc, tcc.GroupKey, sdoPoint)
                    hit = True
                End If
            End If

        End If

        If okToDrop Then

            ' okToDrop is only set to True on paths that also set hit, so Move results whenever
            ' okToDrop is True.
            If hit Then
                dragDropEffects = System.Windows.Forms.DragDropEffects.Move
            Else
                'ドラッグエフェクトの変更
                dragDropEffects = System.Windows.Forms.DragDropEffects.None
            End If

        Else
            '上記理由により写らない
            dragDropEffects = System.Windows.Forms.DragDropEffects.None
        End If

    End Sub

End Class
