' Recomputes the vertical placement of every central-controller image on the drawing page, band by
' band. The method first scans each thumbnail group through getControllerCounts to size each
' device type's band, then turns those sizes into a row index per type. It then walks the types
' and, within each type, the groups from left to right, moving each image's pin to its row while
' keeping X. Manager and root-controller rows are handed to ResetShapeY, resetInterface,
' MoveHorizon and RemoveController on the same collection, so the pins set here are shared state
' those helpers read and change. Finally the canvas height in blocks is grown to fit the lowest
' row and the page shapes are refreshed.
Imports Belnedex.DrawingObjects


''' <summary>
''' 中央管理装置のイメージコレクション
''' </summary>
Partial Public Class CentralControllerImages
    Inherits SpgDocumentCountKeyCollectionBase(Of CentralControllerImages, CentralControllerImage)

#Region "Member"

#End Region

#Region "Function"

    ''' <summary>
    ''' 中央管理装置のY座標を再設定する
    ''' </summary>
    ''' <remarks>Ver2.1.0 ControllerY制御ロジック改修</remarks>
    Private Sub resetControllerY(ByVal groups As ThumbnailImageGroups)

        ' 最大数を取得する
        Dim maxCount As New Dictionary(Of ControllerTypes, Integer)
        ' Every type is seeded with 0 so the indexer reads below find each key. Groups combine
        ' differently by type: PC, HUB, RELAYIF and CONTROLLER keep the largest per-group count,
        ' TOUCHSCREEN and OldBaCNet count the groups that have any, and MANAGER sums over all
        ' groups.
        Call maxCount.Add(ControllerTypes.PC, 0)
        Call maxCount.Add(ControllerTypes.HUB, 0)
        Call maxCount.Add(ControllerTypes.TOUCHSCREEN, 0)
        Call maxCount.Add(ControllerTypes.RELAYIF, 0)
        Call maxCount.Add(ControllerTypes.MANAGER, 0)
        Call maxCount.Add(ControllerTypes.CONTROLLER, 0)
        Call maxCount.Add(ControllerTypes.OldBaCNet, 0)
        For Each grp As ThumbnailImageGroup In groups
            Dim c As Dictionary(Of ControllerTypes, Integer) = Me.getControllerCounts(grp.Key)
            Dim controllerType As ControllerTypes = ControllerTypes.PC
            If maxCount(controllerType) < c(controllerType) Then
                maxCount(controllerType) = c(controllerType)
            End If
            controllerType = ControllerTypes.HUB
            If maxCount(controllerType) < c(controllerType) Then
                maxCount(controllerType) = c(controllerType)
            End If
            controllerType = ControllerTypes.TOUCHSCREEN
            ' This counts groups that contain at least one touch screen, not touch screens
            ' themselves; later the value is only tested for being above zero.
            If c(controllerType) > 0 Then
                maxCount(controllerType) += 1
            End If
            controllerType = ControllerTypes.OldBaCNet
            If c(controllerType) > 0 Then
                maxCount(controllerType) += 1
            End If
            controllerType = ControllerTypes.RELAYIF
            If maxCount(controllerType) < c(controllerType) Then
                maxCount(controllerType) = c(controllerType)
            End If
            controllerType = ControllerTypes.MANAGER
            ' Summed rather than maxed, matching the manager pass below, which stacks each group's
            ' managers under the previous group's by advancing y_block.
            maxCount(controllerType) += c(controllerType)
            controllerType = ControllerTypes.CONTROLLER
            If maxCount(controllerType) < c(controllerType) Then
                maxCount(controllerType) = c(controllerType)
            End If

        Next

        If maxCount(ControllerTypes.RELAYIF) > 0 Then
            ' Selects horizontally drawn interfaces that have a net relay interface among their
            ' parents; each one beyond the first adds a row, so three such interfaces add two.
            Dim relayIfList As IEnumerable(Of CentralControllerImage) = Me.Where(Function(item) item.IsInterfaceDrawHorizon AndAlso
                                                                                     item.ParentKeys.Where(Function(key) Me(key).IsNetRelayInterface).Any)
            If relayIfList.Any Then
                ' IF同士のため件数－1で上部分が少なくて済む
                maxCount(ControllerTypes.RELAYIF) += (relayIfList.Count - 1)
            End If
            'RS485グループごとに加算
            Dim joinRelayifCount As Integer = 0
            ' Each distinct value in _joinRs485Setting is one RS485 join group. A group with two
            ' or more members adds one row, unless some member already has at least two children
            ' that are horizontal interfaces, touch screens or old BACnet modules. Single-member
            ' groups add nothing.
            Dim joinKeyIfList As List(Of Integer) = _joinRs485Setting.Select(Function(keyValue) keyValue.Value) _
                                                    .Distinct().ToList()
            For Each joinKey As Integer In joinKeyIfList
                Dim _isJoin As Boolean = False
                Dim joinIfList As IEnumerable(Of CentralControllerImage) = _joinRs485Setting.Where(Function(keyValue) keyValue.Value = joinKey).Select(Function(keyValue) Me(keyValue.Key))
                If joinIfList.Count > 1 Then
                    For Each item As CentralControllerImage In joinIfList
                        If item.ChildKeys.Where(Function(key) Me(key).IsInterfaceDrawHorizon OrElse Me(key).IsTouchScreen OrElse Me(key).IsOldBacNet).Count >= 2 Then
                            _isJoin = True
                            Exit For
                        End If
                    Next
                    If Not _isJoin Then
                        joinRelayifCount += 1
                    End If
                End If
            Next
            maxCount(ControllerTypes.RELAYIF) += joinRelayifCount
        End If

        Dim newCount As New Dictionary(Of ControllerTypes, Integer)
        ' Row indices are built top-down from the controller band. For example, CONTROLLER 2,
        ' MANAGER 1, RELAYIF 1, HUB 1 and no touch screen or BACnet give MANAGER row 2, RELAYIF 3,
        ' HUB 4 and PC 5. CONTROLLER itself gets no entry, so controllers sit at startY.
        Dim firstAddYBlock As Integer = maxCount(ControllerTypes.CONTROLLER)
        'OldBaCNetによりスイッチモジュールが配置されている場合マスタ端子台の上の位置を開ける。
        If maxCount(ControllerTypes.OldBaCNet) > 0 Then
            firstAddYBlock += 1
        End If
        If maxCount(ControllerTypes.MANAGER) > 0 AndAlso
         firstAddYBlock < 1 Then
            ' This raises the manager row to at least 1, so managers are never placed at startY
            ' itself.
            firstAddYBlock += 1 - firstAddYBlock
        End If
        newCount.Add(ControllerTypes.MANAGER, firstAddYBlock)
        firstAddYBlock += maxCount(ControllerTypes.MANAGER)

        If maxCount(ControllerTypes.RELAYIF) > 0 AndAlso
         firstAddYBlock < 2 Then
            ' This raises the relay interface row to at least 2 whenever relay interfaces exist.
            firstAddYBlock += 2 - firstAddYBlock
        End If
        newCount.Add(ControllerTypes.RELAYIF, firstAddYBlock)
        If maxCount(ControllerTypes.TOUCHSCREEN) > 0 Then
            ' +1 上下のスペースを空けるため
            firstAddYBlock += 1
            newCount.Add(ControllerTypes.TOUCHSCREEN, firstAddYBlock)
        End If
        'OldBaCNetにより描画するスイッチモジュール
        If maxCount(ControllerTypes.OldBaCNet) > 0 Then
            ' +1 配置対象
            firstAddYBlock += 1
            newCount.Add(ControllerTypes.OldBaCNet, firstAddYBlock)
        End If
        ' +1 中央管理装置
        firstAddYBlock += 1
        ' HUB and PC always receive entries, which the manager pass and the canvas sizing rely on
        ' when they index newCount without checking. PC sits below the hub band by the largest
        ' per-group hub count.
        newCount.Add(ControllerTypes.HUB, firstAddYBlock)
        firstAddYBlock += maxCount(ControllerTypes.HUB)
        newCount.Add(ControllerTypes.PC, firstAddYBlock)

        ' Rows are 200 units apart starting at Y 700, so row n maps to 700 + 200 * n; row 5 gives
        ' 1700.
        Dim startY As Double = 700
        ' This steps through the enum's underlying values from PC to OldBaCNet. A value with no
        ' matching Case does nothing, and a type with no newCount entry stays at startY.
        For controllerType As ControllerTypes = ControllerTypes.PC To ControllerTypes.OldBaCNet
            ' y_block is set once per type, not per group. The increment at the end of the MANAGER
            ' case therefore carries into the next group and places that group's managers lower.
            Dim y_block As Double = 0
            y_block = startY
            If newCount.ContainsKey(controllerType) Then
                y_block += newCount(controllerType) * 200
            End If

            ' Groups are taken left to right by MinX, which decides which group's managers end up
            ' highest.
            For Each grp As ThumbnailImageGroup In groups.OrderBy(Function(item) item.MinX)
                Dim targetImages As IEnumerable(Of CentralControllerImage) = Me.Where(Function(item) grp.IsContains(item.Key))
                If Not targetImages.Any Then Continue For

                Select Case controllerType
                    Case ControllerTypes.PC
                        'モニタのY座標をリセット
                        For Each img As CentralControllerImage In targetImages.Where(Function(item) item.IsPC)
                            ' Only Y is replaced; the existing X is kept.
                            img.ImageShape.Pin = New SdoPoint(img.ImageShape.Pin.X, y_block)
                        Next

                    Case ControllerTypes.HUB
                        For Each img As CentralControllerImage In targetImages.Where(Function(item) item.IsHubSwitch)
                            img.ImageShape.Pin = New SdoPoint(img.ImageShape.Pin.X, y_block)
                        Next

                    Case ControllerTypes.TOUCHSCREEN
                        For Each img As CentralControllerImage In targetImages.Where(Function(item) item.IsTouchScreen)
                            img.ImageShape.Pin = New SdoPoint(img.ImageShape.Pin.X, y_block)
                        Next

                    Case ControllerTypes.OldBaCNet
                        'BaCNet変換モジュール
                        For Each img As CentralControllerImage In targetImages.Where(Function(item) item.IsOldBacNet)
                            img.ImageShape.Pin = New SdoPoint(img.ImageShape.Pin.X, y_block)
                        Next

                    ' Category 35003 images and unknown controllers share the relay interface row
                    ' with net relay interfaces.
                    Case ControllerTypes.RELAYIF
                        'リレーIFのY座標をリセット
                        For Each img As CentralControllerImage In targetImages.Where(Function(item) item.IsNetRelayInterface OrElse
                                                                                        item.Master.Category = 35003 OrElse
                                                                                        item.IsUnknownController)
                            img.ImageShape.Pin = New SdoPoint(img.ImageShape.Pin.X, y_block)
                        Next

                    Case ControllerTypes.MANAGER
                        'マネージャーのY座標を確定するためのリレーIFリストを作成
                        Dim relayIFKeys As New List(Of Integer)
                        Dim offset As Integer = 0
                        For Each img As CentralControllerImage In targetImages.Where(Function(item) item.IsManager)
                            relayIFKeys.Add(img.Key)
                            Dim rifs As IEnumerable(Of CentralControllerImage) = Me.Where(Function(item) item.IsInterfaceDrawHorizon AndAlso item.ParentKeys.Contains(img.Key))
                            If rifs.Any Then
                                ' リレーIFを追加
                                relayIFKeys.Add(rifs.First.Key)
                            End If
                        Next
                        offset = relayIFKeys.Count

                        ' The top manager is the first in the group with no parents or no manager
                        ' parent. It alone starts ResetShapeY with the ordered key list;
                        ' resetInterface then runs per manager with the Y that walk produced.
                        Dim topManager As CentralControllerImage = targetImages.Where(Function(item) item.IsManager).Where(Function(item) Not item.ParentKeys.Any OrElse
                                                                                                                           Not item.ParentKeys.Where(Function(key) Me(key).IsManager).Any).FirstOrDefault
                        If topManager IsNot Nothing Then
                            topManager.ResetShapeY(relayIFKeys, y_block, True)
                        End If

                        'マネージャーのY座標をリセット
                        For Each img As CentralControllerImage In targetImages.Where(Function(item) item.IsManager)
                            'ControllerのY座標に合わせる
                            Call resetInterface(img.Key, img.ImageShape.Pin.Y, True)
                        Next
                        ' Picks the category 35002 manager drawn lowest (largest Y); only it keeps
                        ' a hub switch. Every other manager with a hub child has its first hub
                        ' removed, and if no such manager exists, every manager with a hub child
                        ' loses it.
                        Dim manager As CentralControllerImage = targetImages.Where(Function(item) item.IsManager AndAlso item.Master.Category = 35002).OrderByDescending(Function(item) item.ImageShape.Pin.Y).FirstOrDefault()
                        For Each controller As CentralControllerImage In targetImages.Where(Function(item) item.IsManager).ToList
                            Dim joinList = controller.ChildKeys.Where(Function(childKey) Me(childKey).IsHubSwitch).ToList
                            If controller Is manager Then
                                Dim joinManagers = controller.ChildKeys.Where(Function(childKey) Me.IsJoinRs485Manager(controller.Key, childKey)).Select(Function(childKey) Me(childKey))
                                Dim joinManagerMinYImage As CentralControllerImage = joinManagers.OrderBy(Function(image) image.ImageShape.Pin.Y).FirstOrDefault
                                If joinList.Any Then
                                    Dim hubKey As Integer = joinList.First
                                    ' The hub is moved so its X matches the manager's, or lands
                                    ' 200 to the left when a joined RS485 manager hangs below. For
                                    ' example, manager X 1000 and hub X 1300 give a move of -300,
                                    ' or -500 with a joined manager.
                                    Dim moveX As Double = controller.ImageShape.Pin.X - Me(hubKey).ImageShape.Pin.X
                                    If joinManagerMinYImage IsNot Nothing Then
                                        moveX -= 200
                                    End If
                                    Me.MoveHorizon(hubKey, moveX, True)

                                Else
                                    ' Without a hub, drawAddAttachedObject runs first. The first
                                    ' hub-or-PC child is then snapped to the hub row (hub
                                    ' preferred) or else the PC row, and one hub-or-PC child under
                                    ' it goes 200 lower.
                                    drawAddAttachedObject(grp.Key, controller, joinManagerMinYImage)
                                    Dim ctrl = controller.ChildKeys.Where(Function(childKey) Me(childKey).IsHubSwitch OrElse Me(childKey).IsPC)

                                    If ctrl.Any Then
                                        'あった場合は下に合わせる
                                        Dim c As CentralControllerImage = Me(ctrl.First)
                                        Dim y As Double = startY
                                        'HubSwitch優先
                                        If c.IsHubSwitch Then
                                            y += 200 * newCount(ControllerTypes.HUB)
                                        Else
                                            y += 200 * newCount(ControllerTypes.PC)
                                        End If
                                        c.ImageShape.Pin = New SdoPoint(c.ImageShape.Pin.X, y)
                                        c = c.ChildKeys.Where(Function(childKey) Me(childKey).IsHubSwitch OrElse Me(childKey).IsPC).Select(Function(childKey) Me(childKey)).FirstOrDefault
                                        If c IsNot Nothing Then
                                            y += 200
                                            c.ImageShape.Pin = New SdoPoint(c.ImageShape.Pin.X, y)
                                        End If
                                    End If
                                End If
                            ElseIf joinList.Any Then
                                RemoveController(joinList.First, True, True)

                            End If

                        Next

                        ' Advances past this group's manager rows. For example, two managers each
                        ' with an interface give offset 4, moving the next group's managers down
                        ' 800.
                        y_block = y_block + (200 * offset)

                    Case ControllerTypes.CONTROLLER
                        Dim rootControllers As New List(Of Integer)
                        For Each img As CentralControllerImage In
                            targetImages.Where(Function(item) item.IsController OrElse
                                          item.IsScheduleTimer)
                            ' Horizontal schedule timers that have a manager parent are left out
                            ' of the controller walk.
                            If img.IsScheduleTimerDrawHorizon AndAlso
                            img.ParentKeys.Where(Function(key) Me(key).IsManager).Any Then Continue For
                            rootControllers.Add(img.Key)
                        Next
                        ' The walk starts from the first parentless image in the group at startY,
                        ' since CONTROLLER has no row entry.
                        Dim topImage As CentralControllerImage = targetImages.Where(Function(item) Not item.ParentKeys.Any).FirstOrDefault
                        If topImage IsNot Nothing Then
                            topImage.ResetShapeY(rootControllers, y_block, True)
                        End If

                End Select

            Next
        Next

        ' キャンバスのYブロック数を求める
        Dim controllerCount As Double
        ' Canvas height is rounded up to whole 200-unit blocks. PC row 5 gives c_y 1700, floor 8
        ' and remainder 100, so 9 blocks.
        Dim c_y As Double = startY + (newCount(ControllerTypes.PC) * 200)
        controllerCount = Math.Floor(c_y / 200)


        If c_y Mod 200 > 0 Then
            controllerCount += 1
        End If
        ' キャンバスのYブロック数を設定
        If Me.Count > 0 AndAlso Me._tubingSystem.CanvasBlockCount_Y < controllerCount Then
            ' The canvas only grows, and only when the collection holds images; a larger existing
            ' count is kept.
            Me._tubingSystem.CanvasBlockCount_Y = CInt(controllerCount)
        End If
        ' Refreshing after all pins are moved lets the page show the new positions.
        Me._tubingSystem.SdoPage.Shapes.RefreshAll()
    End Sub

#End Region

End Class
