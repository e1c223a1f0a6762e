' Re-lays out the central-control diagram and redraws its wiring in one pass. It sizes the canvas,
' aligns each group's controllers, places the joined RS485 sets and schedule timers, then deletes
' every central-control polyline. It rebuilds the net-relay interface wires and each group's
' input/output and DI/DO lines from the new positions. Joined RS485 entries with a single member
' are dropped from `_joinRs485Setting`. The pass ends with refreshes, an error check over the
' groups, and a custom renderer on the new lines.
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports Belnedex.DrawingObjects
Imports System.Text.RegularExpressions
Imports VALVIRIO.GlobalModule
Imports System.Data

Partial Public Class CentralControllerImages
    Inherits SpgDocumentCountKeyCollectionBase(Of CentralControllerImages, CentralControllerImage)
#Region "Fields"
#End Region

#Region "Methods"
#Region "劃線"
    ''' <summary>
    ''' Positions are settled first, because every wire below is built from the final
    ''' `ImageShape.Pin` values.
    ''' </summary>
    Public Sub DrawLine(ByVal groups As ThumbnailImageGroups, _
                        Optional ByVal groupRightMaxX As Double = -1)

        ' Vertical block count: a count of 9 or more falls back to 3 only when there are no
        ' controllers, and then the view is refreshed and scrolled to the top. Counts from 4 to 8
        ' jump to 9, so 5 becomes 9, while 3 and below are left as they are.
        If _tubingSystem.CanvasBlockCount_Y >= 9 Then
            If Me.Count = 0 Then
                _tubingSystem.CanvasBlockCount_Y = 3
                _tubingSystem.RefreshDrawArea()
                _tubingSystem.SdoPage.Shapes.RefreshAll()
                _tubingSystem.SdoPage.SetWindowVScrollBarScroll(0)
            End If
        ElseIf _tubingSystem.CanvasBlockCount_Y > 3 AndAlso _tubingSystem.CanvasBlockCount_Y < 9 Then
            _tubingSystem.CanvasBlockCount_Y = 9
        End If

        '讓所有以移動過的控制器重新計算位置
        Dim moveItemByWireParentKey = From item In Me Where item.ParentKeys.Any AndAlso Not Me.Contains(item.ParentKeys(0))
        ' `ToList` snapshots the matches before any parent list is cleared.
        For Each item As CentralControllerImage In moveItemByWireParentKey.ToList
            item.ParentKeys.Clear()
        Next

        For Each group In groups
            Dim group1 = group
            ' Only the first controller in each group is shifted horizontally so its pin X equals
            ' `group.MinX`. For example, MinX 500 and pin X 420 give a move of 80.
            Dim firstcentralControllerImage = From c In Me Where c.GroupKey = group1.Key
            If firstcentralControllerImage.Any Then
                Dim firstCc = firstcentralControllerImage.First
                Dim mvX = group.MinX - firstCc.ImageShape.Pin.X
                moveObject(firstCc.Key, mvX, 0)
            End If
        Next

        '群組 從左至右 由上至下 排序
        resetControllerY(groups)

        For Each group In groups
            Dim group1 = group
            Dim centralsAll = From c In Me Where c.GroupKey = group1.Key
            ' The ordering doesn't affect the `Any` test below; only whether a non-horizontal
            ' controller exists matters.
            Dim centrals = From c In centralsAll Order By c.ImageShape.Pin.Y Where Not c.IsInterfaceDrawHorizon
            Dim hideLine As Boolean = False
            ' A group that has such a controller and at most one item gets its items move-locked;
            ' otherwise they are unlocked.
            If centrals.Any AndAlso group.Items.Count <= 1 Then hideLine = True
            For Each c In group.Items
                c.tagetObject.MoveLocked = hideLine
            Next
        Next

        '將有接設定的 對應控制器連接在一起
        If _joinRs485Setting.Any Then
            Dim jointedRS485Keys As New List(Of Integer)
            ' `_joinRs485Setting` maps a controller key to a join value, and each distinct value
            ' is one joined RS485 set handled below.
            Dim JoinList = (From item In _joinRs485Setting.Values).Distinct

            For Each joinKey In JoinList
                Dim rs485GroupKey As Integer = joinKey
                Dim firstImage As CentralControllerImage = Nothing
                Dim ImageX As Double = Double.MaxValue
                Dim MainCentralKey As Integer = 0

                Dim rs485IF = (From keyValue In _joinRs485Setting Where keyValue.Value = rs485GroupKey Select keyValue.Key)

                ' Across the set, `ImageX`/`MainCentralKey` track the leftmost found controller.
                ' `firstImage` becomes the first non-horizontal child lying below its parent,
                ' taken from the last controller in the set that has one, because `Exit For`
                ' leaves only the inner loop.
                For Each mainCentralImageKey In rs485IF
                    Dim mainCentralImage = SearchControllerKey(mainCentralImageKey)
                    If mainCentralImage IsNot Nothing Then
                        If ImageX > mainCentralImage.ImageShape.Pin.X Then
                            ImageX = mainCentralImage.ImageShape.Pin.X
                            MainCentralKey = mainCentralImage.Key
                        End If

                        For Each childKey In mainCentralImage.ChildKeys
                            Dim childImage As CentralControllerImage = Me(childKey)
                            If mainCentralImage.ImageShape.Pin.Y < childImage.ImageShape.Pin.Y AndAlso Not childImage.IsInterfaceDrawHorizon Then
                                firstImage = childImage
                                Exit For
                            End If
                        Next

                    End If
                Next
                ' Sets where no controller has a qualifying child are skipped entirely, including
                ' the pruning at the end.
                If firstImage IsNot Nothing Then
                    'RS485以下是否有接觸控 有 則 不隱藏線
                    If Not (From cKey In Me(MainCentralKey).ChildKeys
                            Where Me(cKey).IsTouchScreen OrElse Me(cKey).IsOldBacNet).Any Then
                        setJoinRs485Children(joinKey)
                    End If


                    ' The chosen child is moved horizontally under the leftmost controller of the
                    ' set.
                    Dim mvX = ImageX - firstImage.ImageShape.Pin.X
                    firstImage.ImageShape.MoveOffset(mvX, 0, True)
                    firstImage.ImageShape.Refresh()

                    '此群RS485 以下的控制器 另外按放 其餘排序同一群組
                    Dim rs485Controllers = From immage In Me Where immage.ParentKeys.Any AndAlso rs485IF.Contains(immage.ParentKeys(0))
                    For Each item As CentralControllerImage In rs485Controllers
                        Dim parentItem = Me(item.ParentKeys(0))
                        item.ImageShape.Pin = New SdoPoint(parentItem.ImageShape.Pin.X + 200, parentItem.ImageShape.Pin.Y)
                        item.ImageShape.Refresh()
                    Next

                    '該群組 是否有另一個主控 有則將群組搬到一樣
                    For Each otherCentralKeyValue In _joinRs485Setting.Where(Function(item) item.Value = joinKey)
                        Dim otherCentral = SearchControllerKey(otherCentralKeyValue.Key)
                        If otherCentral IsNot Nothing Then
                            For Each childKey In otherCentral.ChildKeys
                                Dim childImage As CentralControllerImage = Me(childKey)
                                If otherCentral.ImageShape.Pin.Y < childImage.ImageShape.Pin.Y AndAlso Not childImage.IsInterfaceDrawHorizon Then
                                    '垂直接線
                                    childImage.GroupKey = firstImage.GroupKey
                                End If
                            Next

                        End If
                    Next

                    Dim rs485IF2 = (From keyValue In _joinRs485Setting
                                    Where keyValue.Value = joinKey
                                    Select keyValue.Key)
                    ' A set with only one member is queued here and removed after the loop,
                    ' because removing it at once would change the dictionary that `JoinList` and
                    ' the other queries still read.
                    If rs485IF2.Count <= 1 Then
                        jointedRS485Keys.Add(rs485IF2.First)
                    End If
                End If
            Next

            For Each item As Integer In jointedRS485Keys
                _joinRs485Setting.Remove(item)
            Next

        End If

        ' Schedule timers with an existing parent are taken in parent-Y order. Each is set 200
        ' right of and 200 above its parent, then marked with the schedule-timer wire type.
        Dim schedules = (From item In Me Where item.IsScheduleTimerDrawHorizon AndAlso item.ParentKeys.Any AndAlso Me.Contains(item.ParentKeys(0))).OrderBy(Function(item) Me(item.ParentKeys(0)).ImageShape.Pin.Y)
        For Each item As CentralControllerImage In schedules
            Dim parentItem = Me(item.ParentKeys(0)).ImageShape
            item.ImageShape.Pin = New SdoPoint(parentItem.Pin.X + 200, parentItem.Pin.Y - 200)
            item.ParentConnectWireType = ControlWireTypeKeys.CentralControl_ScheduleTimerWiring
        Next
        _tubingSystem.SdoPage.Shapes.RefreshAll()

        ' Keys are collected first so the Shapes collection isn't changed while it is being
        ' enumerated. Every central-control polyline is removed here, with its wire, and redrawn below.
        Dim remove_ShapeKeyList As New List(Of Integer)
        For Each shape In _tubingSystem.SdoPage.Shapes
            If TypeOf (shape) Is SdoPolylineShape AndAlso shape.LayerKey = ReservedLayerKeys.CentralControl Then
                remove_ShapeKeyList.Add(shape.Key)
                _tubingSystem.RemoveLineConnectedObject(shape)
            End If
        Next
        For shp_No = 0 To remove_ShapeKeyList.Count - 1
            _tubingSystem.SdoPage.Shapes.Remove(remove_ShapeKeyList(shp_No), True)
        Next

        '控制器所在中央主控顯示與否 start
        Dim centralKeysWithHideInterFaceBySTBT As List(Of Integer) = (From item In Me
                                                                      Where item.IsTouchScreen OrElse item.IsOldBacNet
                                                                      Select item.Key).ToList

        Dim netRelayInterfaces = From item In Me Where item.IsNetRelayInterface
        ' Join values not yet drawn. Once a set is drawn its value is removed, so its other
        ' members are skipped at the `Continue For`.
        Dim rs485Keys = (From keyValue In _joinRs485Setting Select keyValue.Value).Distinct.ToList
        Dim netRelayInterfaceKeys = (From item In Me Where item.IsNetRelayInterface Select item.Key).ToList
        Dim InterfaceHeight As Integer = 0
        ' Interfaces are handled left to right, which makes the leftmost member of each joined set
        ' the start of its wire chain.
        For Each item As CentralControllerImage In netRelayInterfaces.OrderBy(Function(net) net.ImageShape.Pin.X)
            If netRelayInterfaceKeys.Contains(item.Key) Then
                If _joinRs485Setting.ContainsKey(item.Key) AndAlso Not rs485Keys.Contains(_joinRs485Setting(item.Key)) Then Continue For
                Dim isHide As Boolean = False
                If item.ChildKeys.Where(Function(childKey) centralKeysWithHideInterFaceBySTBT.Contains(childKey)).Any Then
                    isHide = True
                End If

                ' `InterfaceHeight` is the running vertical offset shared by the interface and its
                ' partners.
                item.InterfaceHeight = InterfaceHeight
                netRelayInterfaceKeys.Remove(item.Key)

                resetInterface(item.Key, item.ImageShape.Pin.Y + item.InterfaceHeight)

                If _joinRs485Setting.ContainsKey(item.Key) Then
                    rs485Keys.Remove(_joinRs485Setting(item.Key))
                    Dim otherNetRelayInterfaces = From keyValue In _joinRs485Setting
                                                  Where keyValue.Value = _joinRs485Setting(item.Key) AndAlso keyValue.Key <> item.Key
                                                  Select Me(keyValue.Key)
                    Dim maxImage As CentralControllerImage = Nothing
                    Dim preImage As CentralControllerImage = item
                    ' Partners are joined pairwise in X order, the first one to the current
                    ' (leftmost) interface, so a group of n interfaces gets n - 1 wires.
                    For Each centralImage In otherNetRelayInterfaces.OrderBy(Function(otherCentral) otherCentral.ImageShape.Pin.X)
                        isHide = True
                        centralImage.InterfaceHeight = InterfaceHeight
                        ' `preImage` starts as `item`, so it is never Nothing on the first
                        ' partner.
                        If preImage Is Nothing Then
                            preImage = centralImage
                            Continue For
                        End If

                        maxImage = preImage
                        preImage = centralImage
                        If maxImage Is Nothing OrElse preImage Is Nothing Then Continue For


                        ' The six-point wire drops from the left pin, angles 30 right and down,
                        ' runs across, then climbs mirror-image to the right pin. With pins
                        ' (100,500) and (400,500) and offset 0, the points are (100,500),
                        ' (100,580), (130,610), (370,610), (400,580), (400,500).
                        Dim controlHeight As Double = 80
                        Dim addWidth As Double = 30
                        Dim controlPntArrayList As New SdoPointCollection
                        controlPntArrayList.Clear()
                        controlPntArrayList.Add(maxImage.ImageShape.Pin)
                        controlPntArrayList.Add(maxImage.ImageShape.Pin.X, maxImage.ImageShape.Pin.Y + controlHeight + InterfaceHeight)
                        controlPntArrayList.Add(maxImage.ImageShape.Pin.X + addWidth, maxImage.ImageShape.Pin.Y + controlHeight + addWidth + InterfaceHeight)
                        controlPntArrayList.Add(preImage.ImageShape.Pin.X - addWidth, preImage.ImageShape.Pin.Y + controlHeight + addWidth + InterfaceHeight)
                        controlPntArrayList.Add(preImage.ImageShape.Pin.X, preImage.ImageShape.Pin.Y + controlHeight + InterfaceHeight)
                        controlPntArrayList.Add(preImage.ImageShape.Pin)

                        ' The region spans the two pins that the wire connects.
                        Dim rg = New SdoRectRegion(maxImage.ImageShape.Pin, preImage.ImageShape.Pin)
                        '劃線
                        drawControlWireCentralControl(ControlWireTypeKeys.CentralControl_ConnectNetRelayWire, rg, controlPntArrayList)
                    Next
                End If

                ' Each interface that is hidden or has joined partners pushes later interfaces'
                ' wires 200 lower, so the offsets run 0, 200, 400 and so on.
                If isHide Then
                    InterfaceHeight += 200
                End If
            End If
        Next
        'end

#Region "[設定群組之 輸入輸出 大盤 圖示"
        '設定群組之 輸入輸出 大盤 圖示
        Dim remindItems = items.ToList

        For Each group In groups
            ' Groups without controllers from `getGroupControllers` get no input/output or DI/DO
            ' lines.
            Dim containerInterfaces = getGroupControllers(group.Key, groups)
            If containerInterfaces.Any Then
                drawGroupControllers(group.Key, containerInterfaces, groups, remindItems) '劃輸入輸出線
                Dim groupCentrals = From central In remindItems Where central.GroupKey = group.Key
                If groupCentrals.Any Then
                    ' Keys are sorted by Y descending, so `Last` is the topmost controller. Its
                    ' first parent is appended so the DI/DO line reaches up to it.
                    containerInterfaces = (From central In groupCentrals Order By central.ImageShape.Pin.Y Descending Select central.Key).ToList
                    Dim lastCentral = Me(containerInterfaces.Last)
                    If lastCentral.ParentKeys.Any Then containerInterfaces.Add(lastCentral.ParentKeys(0))
                    drawGroupControllers(group.Key, containerInterfaces, groups, remindItems) '劃DI DO 分群線
                End If
            End If
        Next
#End Region

        ' Display refreshes run after all shapes are created, so the scroll position and
        ' information layer reflect the new layout.
        clearComments()
        _tubingSystem.RefreshDrawArea()
        _tubingSystem.SdoPage.Shapes.RefreshAll()
        _tubingSystem.SdoPage.AdjustScrollBarPos()
        _tubingSystem.Drawing.RefreshInformationLayer(False)

        ' Errors are checked against the final positions and wires.
        _tubingSystem.ErrorCheckCentralControls(groups, Me)

        '隱藏線段
        For Each shp In _tubingSystem.SdoPage.Shapes
            ' Every central-control polyline, including the ones just drawn, is given
            ' `CentralControlLineShape` as its draw routine, so this step has to come after all
            ' wires exist.
            If shp.ShapeType = SdoShapeTypes.ポリライン AndAlso shp.LayerKey = ReservedLayerKeys.CentralControl Then
                shp.DrawShape = AddressOf CentralControlLineShape
            End If
        Next

    End Sub
#End Region
#End Region
End Class
