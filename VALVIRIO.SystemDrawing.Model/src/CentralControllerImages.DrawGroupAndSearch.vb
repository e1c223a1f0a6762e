' Draws the connection wires between central controller images grouped on a system drawing, and
' offers lookups over the collection by key, image shape key, group and clicked point.
' drawGroupControllers walks a caller-supplied list of controller keys. For each one it picks a
' route to its first parent from the controller's flags and relative position, or routes it to a
' fixed line near y 520 when it has no parent, and then draws an extra wire toward the group named
' by GroupKeyLineSetting. Each visited controller is removed from the shared unprocessed list, and
' the walk stops once that list is empty. getGroupControllers and getParentControllerKeys build a
' key chain by following parent links upward, and the Search methods resolve keys and points back
' to controllers and shapes.
Imports Belnedex.DrawingObjects

Partial Public Class CentralControllerImages
    Inherits SpgDocumentCountKeyCollectionBase(Of CentralControllerImages, CentralControllerImage)

#Region "メンバー変数"

#End Region

#Region "メソッド"

    ''' <summary>
    ''' Shifts by moveX, horizontally, the first comment attached to the target's image shape, then
    ''' recurses through ChildKeys so the whole subtree's labels move by the same amount; a
    ''' controller with no attached comment still has its children processed.
    ''' </summary>
    Private Sub moveLabel(target As CentralControllerImage, moveX As Double)
        Dim wireLabels = Me.TubingSystem.Comments.Where(Function(d) d.Shape.ParentShapeKey = target.ImageShapeKey)
        If wireLabels.Any = True Then
            ' Only the first matching comment moves; other comments parented to the same shape
            ' stay where they are.
            wireLabels.First.Shape.MoveOffset(moveX, 0)
        End If
        For Each child In target.ChildKeys
            moveLabel(Me.Item(child), moveX)
        Next
    End Sub

    ''' <summary>
    ''' Returns the parent chain starting at the group member with the largest pin Y; an empty group
    ''' gives an empty list.
    ''' </summary>
    Private Function getGroupControllers(ByVal groupKey As Integer, ByVal groups As ThumbnailImageGroups) As Generic.List(Of Integer)
        Dim ret As New Generic.List(Of Integer)
        Dim controllers = From item In items Where item.GroupKey = groupKey Order By item.ImageShape.Pin.Y Descending

        If controllers.Any = True Then
            ret.AddRange(getParentControllerKeys(controllers.First.Key, groupKey, groups))
        End If
        Return ret
    End Function

    ''' <summary>
    ''' Collects controllerKey and then, depth first, the keys reached through ParentKeys. A manager
    ''' with a GroupKeyLineSetting may first jump to another controller, whose key is added and
    ''' whose parents are followed instead of the original's.
    ''' </summary>
    Private Function getParentControllerKeys(ByVal controllerKey As Integer, ByVal groupKey As Integer, ByVal groups As ThumbnailImageGroups) As Generic.List(Of Integer)
        Dim ret As New Generic.List(Of Integer)
        Dim controller = Me.Item(controllerKey)
        ret.Add(controller.Key)

        If controller.IsManager Then
            If controller.GroupKeyLineSetting.HasValue Then
                Dim parents As IOrderedEnumerable(Of CentralControllerImage) = Nothing
                ' Called with another group's key, the jump goes to that group's largest-Y member;
                ' groupKey is ByVal, so reassigning it below only changes what the recursive calls
                ' receive.
                If groupKey <> controller.GroupKey Then
                    parents = From item In items Where item.GroupKey = groupKey Order By item.ImageShape.Pin.Y Descending
                ElseIf Math.Abs(controller.ImageShape.Pin.X - groups(controller.GroupKey).MinX) >= 520 Then
                    groupKey = controller.GroupKeyLineSetting.Value
                    parents = From item In items Where item.GroupKey = groupKey AndAlso item.Key <> controller.Key Order By item.ImageShape.Pin.Y Descending
                End If
                If parents IsNot Nothing AndAlso parents.Any = True Then
                    controller = parents.First
                    ret.Add(controller.Key)
                End If
            End If
        End If

        For Each parentKey In controller.ParentKeys
            ' Keys already gathered at this level and keys absent from the collection are skipped.
            If ret.Contains(parentKey) = False AndAlso Me.Contains(parentKey) = True Then
                ret.AddRange(getParentControllerKeys(parentKey, groupKey, groups))
            End If
        Next
        Return ret
    End Function

#End Region

#Region "共有メソッド"

    ''' <summary>
    ''' 該当するグルーピングのコントローラーを描画
    ''' </summary>
    ''' <param name="targetGroupKey">グルーピングのキー</param>
    ''' <param name="targetControllers">グルーピング内のコントローラーKey</param>
    ''' <param name="groups">グルーピングデータ</param>
    ''' <param name="unProcessedControllers">処理未の連動と表示設定</param>
    Private Sub drawGroupControllers(ByVal targetGroupKey As Integer, _
                                    ByVal targetControllers As Generic.List(Of Integer), _
                                    ByVal groups As ThumbnailImageGroups, _
                                        ByRef unProcessedControllers As Generic.List(Of CentralControllerImage))
        Dim parentImage As CentralControllerImage = Nothing
        Dim region As SdoRectRegion
        Dim rsPoints As New SdoPointCollection
        ' cBaseX (70) is the diagonal offset for relay and cross-group routes; cButtonX (30) is
        ' the bevel taken off an image's left edge.
        Dim cBaseX As Double = 70
        Dim cButtonX As Double = 30

        For i = 0 To targetControllers.Count - 1
            Dim target = Me.Item(targetControllers(i))

            '描画されていないコントローラーの場合描画
            If unProcessedControllers.Contains(target) = True Then
                ' Removal happens before drawing, so a controller counts as processed even when no
                ' branch below draws a wire for it; the caller sees the shrunken list through
                ' ByRef.
                unProcessedControllers.Remove(target)
            End If


            '親がいない場合
            If target.ParentKeys.Count = 0 Then
                ' Controllers without parents are wired to a fixed y of 520 + 17 + 40 = 577.
                Dim interfaceHeightUp = 17 '親がいない場合上の設定を描画
                If target.IsController = True OrElse target.IsScheduleTimer = True Then
                    rsPoints = New SdoPointCollection
                    rsPoints.Clear()

                    Dim popOffsetX = target.ImageShape.Pin.X - target.ImageShape.Width / 2

                    ' Example: pin (1000, 900), width 100 gives popOffsetX 950 and points
                    ' (950,900), (920,870), (920,567), (920,577): out of the left edge, a 30-unit
                    ' bevel, then a vertical run to the fixed line.
                    rsPoints.Add(popOffsetX, target.ImageShape.Pin.Y)
                    rsPoints.Add(popOffsetX - cButtonX, target.ImageShape.Pin.Y - cButtonX)
                    rsPoints.Add(popOffsetX - cButtonX, 520 + interfaceHeightUp + cButtonX)
                    rsPoints.Add(popOffsetX - cButtonX, 520 + interfaceHeightUp + 40)

                    ' The region has zero width at the pin's X and spans from the pin's Y to 577.
                    region = New SdoRectRegion(target.ImageShape.Pin.X, target.ImageShape.Pin.Y, target.ImageShape.Pin.X, 520 + interfaceHeightUp + 40)
                    drawControlWireCentralControl(target.ParentConnectWireType, region, rsPoints)


                ElseIf target.IsNetRelayInterface = True Then
                    rsPoints = New SdoPointCollection
                    rsPoints.Clear()
                    ' Net relay interfaces run straight from the pin to the fixed line with no
                    ' bevel.
                    rsPoints.Add(target.ImageShape.Pin)
                    rsPoints.Add(target.ImageShape.Pin.X, 520 + interfaceHeightUp + 40)
                    region = New SdoRectRegion(target.ImageShape.Pin.X, target.ImageShape.Pin.Y, target.ImageShape.Pin.X, 520 + interfaceHeightUp + 40)
                    drawControlWireCentralControl(target.ParentConnectWireType, region, rsPoints)
                Else
                    rsPoints = New SdoPointCollection
                    rsPoints.Clear()

                    Dim popOffsetX = target.ImageShape.Pin.X - target.ImageShape.Width / 2

                    ' Same left-edge route as for controllers and schedule timers, minus the point
                    ' at y 567.
                    rsPoints.Add(popOffsetX, target.ImageShape.Pin.Y)
                    rsPoints.Add(popOffsetX - cButtonX, target.ImageShape.Pin.Y - cButtonX)
                    rsPoints.Add(popOffsetX - cButtonX, 520 + interfaceHeightUp + 40)

                    region = New SdoRectRegion(target.ImageShape.Pin.X, target.ImageShape.Pin.Y, target.ImageShape.Pin.X, 520 + interfaceHeightUp + 40)
                    drawControlWireCentralControl(target.ParentConnectWireType, region, rsPoints)

                End If

            Else
                '親がいる場合
                parentImage = Me.SearchControllerKey(target.ParentKeys(0))

                ' Only the first parent is used for routing; equal Y or the horizontal-interface
                ' flag selects a side-by-side route.
                If target.ImageShape.Pin.Y = parentImage.ImageShape.Pin.Y OrElse target.IsInterfaceDrawHorizon = True Then
                    If target.IsInterfaceDrawHorizon = False Then

                        ' When both ends are relay-type, the wire gets 70-unit shoulders: target
                        ' pin, (target X - 70, target Y - 70), (parent X + 70, parent Y - 70),
                        ' parent pin; otherwise a plain pin-to-pin wire is drawn.
                        If target.IsNetRelayInterface = True AndAlso (parentImage.IsNetRelayInterface = True OrElse parentImage.Master.Category = ControllerCategory.NetRelay OrElse parentImage.IsUnknownController) Then
                            rsPoints = New SdoPointCollection
                            rsPoints.Clear()
                            rsPoints.Add(target.ImageShape.Pin)
                            rsPoints.Add(target.ImageShape.Pin.X - cBaseX, target.ImageShape.Pin.Y - cBaseX)
                            rsPoints.Add(parentImage.ImageShape.Pin.X + cBaseX, parentImage.ImageShape.Pin.Y - cBaseX)
                            rsPoints.Add(parentImage.ImageShape.Pin)
                            region = New SdoRectRegion(target.ImageShape.Pin, parentImage.ImageShape.Pin)
                            drawControlWireCentralControl(target.ParentConnectWireType, region, rsPoints)
                        Else
                            region = New SdoRectRegion(target.ImageShape.Pin, parentImage.ImageShape.Pin)
                            drawControlWireCentralControl(target.ParentConnectWireType, region)
                        End If

                    Else


                        ' For a relay interface parent listed in _joinRs485Setting, the wire
                        ' attaches instead to the controller with the largest pin X among those
                        ' sharing its setting value, which may be the parent itself.
                        If parentImage.IsNetRelayInterface = True AndAlso _joinRs485Setting.ContainsKey(parentImage.Key) = True Then

                            Dim jpRs485Setteling = From keyValue In _joinRs485Setting _
                                                    Where keyValue.Value = _joinRs485Setting(parentImage.Key) _
                                                    Select Me.Item(keyValue.Key)

                            Dim maxRsSetting = (From rsitem In jpRs485Setteling Order By rsitem.ImageShape.Pin.X Descending).FirstOrDefault

                            If maxRsSetting Is Nothing = False Then
                                parentImage = maxRsSetting
                            End If

                        End If

                        Dim cIX As Double = 0
                        ' The parent's InterfaceHeight and, for a manager parent, a 20-unit X
                        ' offset apply only to the parent end, so the long run slopes whenever
                        ' InterfaceHeight is nonzero.
                        Dim cIY As Double = parentImage.InterfaceHeight
                        Dim interfaceXWire As Double = 30
                        Dim interfaceYWire As Double = 80

                        If parentImage.IsManager Then
                            cIX = 20
                        End If


                        rsPoints = New SdoPointCollection
                        rsPoints.Clear()
                        rsPoints.Add(parentImage.ImageShape.Pin.X + cIX, parentImage.ImageShape.Pin.Y) ' 親接続点

                        'FDCの場合20のオフセットを追加
                        rsPoints.Add(parentImage.ImageShape.Pin.X + cIX, parentImage.ImageShape.Pin.Y + interfaceYWire + cIY)
                        ' Example: parent pin (500,600), InterfaceHeight 10, not a manager, target
                        ' pin (900,600) gives points (500,600), (500,690), (530,720), (870,710),
                        ' (900,680), (900,600).
                        rsPoints.Add(parentImage.ImageShape.Pin.X + cIX + interfaceXWire, parentImage.ImageShape.Pin.Y + interfaceYWire + interfaceXWire + cIY)
                        rsPoints.Add(target.ImageShape.Pin.X - interfaceXWire, target.ImageShape.Pin.Y + interfaceYWire + interfaceXWire)

                        rsPoints.Add(target.ImageShape.Pin.X, target.ImageShape.Pin.Y + interfaceYWire)
                        rsPoints.Add(target.ImageShape.Pin)
                        region = New SdoRectRegion(parentImage.ImageShape.Pin, target.ImageShape.Pin)

                        ' Drawn as ControlWireType.Horizon regardless of the target's
                        ' ParentConnectWireType.
                        drawControlWireCentralControl(ControlWireType.Horizon, region, rsPoints)

                    End If

                ElseIf target.IsScheduleTimerDrawHorizon = True Then
                    ' Schedule timer route: from the target's left edge along the target's Y to
                    ' the parent's X, then along that X to the parent's edge at Pin.Y minus half
                    ' its height.
                    Dim p = parentImage.ImageShape
                    rsPoints = New SdoPointCollection
                    rsPoints.Add(target.ImageShape.Pin.X - target.ImageShape.Width / 2, target.ImageShape.Pin.Y)
                    rsPoints.Add(p.Pin.X, target.ImageShape.Pin.Y)
                    rsPoints.Add(p.Pin.X, p.Pin.Y - p.Height / 2)
                    region = New SdoRectRegion(target.ImageShape.Pin, p.Pin)

                    drawControlWireCentralControl(target.ParentConnectWireType, region, rsPoints)
                ElseIf target.IsTouchScreen = True OrElse target.IsOldBacNet Then
                    region = New SdoRectRegion(target.ImageShape.Pin, parentImage.ImageShape.Pin)
                    drawControlWireCentralControl(target.ParentConnectWireType, region)
                ElseIf target.IsHubSwitch OrElse target.IsPC Then

                    ' Hub switches and PCs get a straight wire when vertically aligned, otherwise
                    ' an L-shaped route that runs at the target's X to the parent's Y and then
                    ' across.
                    If target.ImageShape.Pin.X = parentImage.ImageShape.Pin.X Then
                        region = New SdoRectRegion(target.ImageShape.Pin, parentImage.ImageShape.Pin)
                        drawControlWireCentralControl(target.ParentConnectWireType, region)
                    Else
                        rsPoints = New SdoPointCollection
                        rsPoints.Clear()
                        rsPoints.Add(target.ImageShape.Pin)
                        rsPoints.Add(target.ImageShape.Pin.X, parentImage.ImageShape.Pin.Y)
                        rsPoints.Add(parentImage.ImageShape.Pin)

                        region = New SdoRectRegion(target.ImageShape.Pin, parentImage.ImageShape.Pin)
                        drawControlWireCentralControl(target.ParentConnectWireType, region, rsPoints)
                    End If

                ElseIf target.IsManager = False OrElse isCheckExistsManagerUp(target) = False OrElse target.ImageShape.Pin.X = parentImage.ImageShape.Pin.X Then
                    rsPoints = New SdoPointCollection
                    rsPoints.Clear()
                    Dim p = target.ImageShape.Pin
                    p.X -= target.ImageShape.Width / 2
                    rsPoints.Add(p)
                    rsPoints.Add(p.X - cButtonX, p.Y - cButtonX)
                    Dim popOffsetX As Double = parentImage.ImageShape.Pin.X
                    popOffsetX -= parentImage.ImageShape.Width / 2
                    ' Example: target pin (1000,900) width 100, parent pin (600,500) width 80
                    ' gives points (950,900), (920,870), (530,530), (560,500).
                    rsPoints.Add(popOffsetX - cButtonX, parentImage.ImageShape.Pin.Y + cButtonX)
                    rsPoints.Add(popOffsetX, parentImage.ImageShape.Pin.Y)
                    region = New SdoRectRegion(p, parentImage.ImageShape.Pin)
                    drawControlWireCentralControl(target.ParentConnectWireType, region, rsPoints)

                End If

            End If


            ' A line setting naming a group that is no longer in groups is cleared, and the rest
            ' of this iteration, including the early-exit check, is skipped.
            If target.GroupKeyLineSetting Is Nothing = False Then
                If groups.Contains(target.GroupKeyLineSetting.Value) = False Then
                    target.GroupKeyLineSetting = Nothing
                    Continue For
                Else
                    '親接続を行うグルーピング番号を取得

                    Dim maxX As Double = groups(target.GroupKeyLineSetting.Value).MinX
                    ' maxX takes the larger of the two groups' MinX values, so the cross-group
                    ' wire reaches at least as far as the target's own group.
                    Dim rightX = groups(target.GroupKey).MinX


                    If maxX < rightX Then
                        maxX = rightX
                    End If


                    Dim thumbnailBaseX = getThumbnailBaseX(maxX)
                    Dim prevInterfaceController As CentralControllerImage = Nothing

                    ' Probes for a controller at X maxX every 200 units from the target's Y down
                    ' to 590, keeping the first hit; a target Y of 990 probes 990, 790 and 590,
                    ' while a target Y below 590 probes nothing.
                    For y = target.ImageShape.Pin.Y To 520 + cBaseX Step -200
                        prevInterfaceController = SearchControllerSdoPoint(New SdoPoint(maxX, y))
                        If prevInterfaceController Is Nothing = False Then
                            Exit For
                        End If
                    Next

                    rsPoints = New SdoPointCollection
                    rsPoints.Clear()
                    rsPoints.Add(target.ImageShape.Pin.X, target.ImageShape.Pin.Y)
                    rsPoints.Add(target.ImageShape.Pin.X + cBaseX, target.ImageShape.Pin.Y - cBaseX)

                    ' Stays True unless the line-setting group's first controller is still
                    ' reachable through its weak reference, belongs to this collection and is
                    ' either not a relay interface or a relay interface that already has parents.
                    Dim isInterfaceDraw As Boolean = True

                    If groups(target.GroupKeyLineSetting.Value).Controllers.Any = True Then
                        Dim grCentralController As CentralControllerImage = Nothing
                        If groups(target.GroupKeyLineSetting.Value).Controllers(0).TryGetTarget(grCentralController) = True Then
                            If Me.Contains(grCentralController) = True Then
                                If grCentralController.IsNetRelayInterface Then
                                    If grCentralController.ParentKeys.Any = True Then
                                        isInterfaceDraw = False
                                    End If
                                Else
                                    isInterfaceDraw = False
                                End If
                            End If
                        End If
                    End If

                    ' When isInterfaceDraw is False the vertical run shifts left by half the
                    ' target's width plus 30; e.g. thumbnailBaseX 1200 and width 100 give dw 1120.
                    Dim dw As Double = thumbnailBaseX - If(isInterfaceDraw = True, 0, target.ImageShape.Width / 2 + cButtonX)

                    ' These two points, (dw - 35, Y - 70) and (dw, Y - 105), bevel the route into
                    ' the vertical run at dw.
                    rsPoints.Add(dw - cBaseX / 2, target.ImageShape.Pin.Y - cBaseX)
                    rsPoints.Add(dw, target.ImageShape.Pin.Y - cBaseX - cBaseX / 2)

                    ' With no controller found the run ends at the fixed line (590, then 577);
                    ' otherwise it bevels by 30 into the found controller at its Y.
                    If prevInterfaceController Is Nothing Then
                        ''すべての上にインターフェイスを繋げる
                        Dim interfaceHeightUp = 17
                        rsPoints.Add(dw, 520 + cBaseX)
                        rsPoints.Add(dw, 520 + interfaceHeightUp + 40)
                    Else
                        Dim prevInterfacePin = prevInterfaceController.ImageShape.Pin
                        rsPoints.Add(dw, prevInterfaceController.ImageShape.Pin.Y + cButtonX)
                        rsPoints.Add(dw + cButtonX, prevInterfaceController.ImageShape.Pin.Y)
                    End If

                    ' The region spans from the target's pin to (thumbnailBaseX, 520).
                    region = New SdoRectRegion(target.ImageShape.Pin.X, target.ImageShape.Pin.Y, thumbnailBaseX, 520)
                    drawControlWireCentralControl(target.ParentConnectWireType, region, rsPoints)

                End If
            End If

            ' Stops once every unprocessed controller has been visited, leaving any remaining keys
            ' in targetControllers undrawn.
            If unProcessedControllers.Any = False Then
                Exit For
            End If

        Next


    End Sub


    ''' <summary>
    ''' クリックされた位置にコントローラーが存在するか？
    ''' </summary>
    ''' <param name="point">クリックされた座標</param>
    ''' <returns>存在するコントローラーのSdoImageShape</returns>
    ''' <remarks></remarks>
    Public Function SearchController(ByVal point As SdoPoint) As SdoImageShape

        ' Hit-tests the drawing page at the point through the tubing system; a hit that is not an
        ' SdoImageShape yields Nothing.
        Dim ret As SdoShape
        ret = Me._tubingSystem.SearchSdoShapeEx(Me._tubingSystem.SdoPage, point, _
            GlobalModule.ReservedLayerKeys.None, CType(0, Belnedex.DrawingObjects.SdoShapeTypes), Nothing, 1)
        If ret Is Nothing = False AndAlso TypeOf (ret) Is SdoImageShape Then
            Return CType(ret, SdoImageShape)
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Linear scan returning the image shape of the first controller whose ImageShapeKey matches,
    ''' or Nothing.
    ''' </summary>
    Public Function SearchController(ByVal ImageKey As Integer) As SdoImageShape
        For Each control As CentralControllerImage In Me
            If control.ImageShapeKey = ImageKey Then
                Return control.ImageShape
            End If
        Next
        Return Nothing
    End Function

    Public Function SearchControllerSdoPoint(ByVal point As SdoPoint) As CentralControllerImage

        ' Hit-tests the point, then maps the image's key back to its controller; Nothing if
        ' nothing is hit or the hit shape belongs to no controller here.
        Dim image = SearchController(point)
        If image Is Nothing = False Then
            For Each control As CentralControllerImage In Me
                If control.ImageShapeKey = image.Key Then
                    Return control
                End If
            Next
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' コントローラーキーでコントローラーを取得する
    ''' </summary>
    ''' <param name="key">コントローラーのキー</param>
    ''' <returns>セントラルコントローラーイメージ</returns>
    Public Function SearchControllerKey(ByVal key As Integer) As CentralControllerImage
        ' Linear scan by Key returning the first match or Nothing; drawGroupControllers resolves
        ' the first parent with it.
        For Each control As CentralControllerImage In Me
            If control.Key = key Then
                Return control
            End If
        Next
        Return Nothing
    End Function
    ''' <summary>
    ''' SDOのデータを取得する
    ''' </summary>
    ''' <param name="ImageKey">キー</param>
    ''' <returns>キーによって取得するコントローラーイメージ</returns>
    Public Function SearchControllerImageKey(ByVal ImageKey As Integer) As CentralControllerImage
        ' Returns the controller rather than its shape, unlike the Integer overload of
        ' SearchController.
        For Each control As CentralControllerImage In Me
            If control.ImageShapeKey = ImageKey Then
                Return control
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' グルーピングコントローラーを取得する
    ''' </summary>
    ''' <param name="groupKey">グルーピングのキー</param>
    ''' <returns>該当するグルーピングのコントローラーリスト</returns>
    Public Function GetControllers(ByVal groupKey As Integer) As List(Of CentralControllerImage)
        ' Collects in the collection's enumeration order; a group with no members gives an empty
        ' list.
        Dim controllers = New List(Of CentralControllerImage)
        For Each control As CentralControllerImage In Me
            If control.GroupKey = groupKey Then
                controllers.Add(control)
            End If
        Next
        Return controllers
    End Function

    ''' <summary>
    ''' Returns the first parentless group member in enumeration order, so with several roots the
    ''' result depends on that order; Nothing if there is none.
    ''' </summary>
    Public Function SearchParentMost(ByVal groupKey As Integer) As CentralControllerImage
        For Each control As CentralControllerImage In Me
            If control.GroupKey = groupKey Then
                If control.ParentKeys.Count = 0 Then
                    Return control
                End If
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' フロントに一番近いコントローラーを取得する
    ''' </summary>
    ''' <param name="groupKey">グルーピングキー</param>
    ''' <returns>フロントに一番近いコントローラー</returns>
    ''' <remarks></remarks>
    Public Function SearchChildMost(ByVal groupKey As Integer) As CentralControllerImage
        ' Coordinates are held as Integer, so pin positions are rounded when stored; the tie test
        ' also rounds the candidate's Y, while the larger-Y test compares the candidate's
        ' unrounded Y.
        Dim key As Integer = 0
        Dim targetX As Integer = 0
        Dim targetY As Integer = 0
        ' isFirst stays True for a group with no members, so the placeholder key 0 is never looked
        ' up.
        Dim isFirst As Boolean = True

        For Each control As CentralControllerImage In Me
            If control.GroupKey = groupKey Then
                If isFirst Then
                    key = control.Key
                    targetX = control.ImageShape.Pin.X
                    targetY = control.ImageShape.Pin.Y
                    isFirst = False
                Else
                    ' A larger Y always wins. Failing that, at the same Y a smaller X wins.
                    If targetY < control.ImageShape.Pin.Y Then
                        key = control.Key
                        targetX = control.ImageShape.Pin.X
                        targetY = control.ImageShape.Pin.Y
                    ElseIf targetY = CInt(control.ImageShape.Pin.Y) AndAlso targetX > control.ImageShape.Pin.X Then
                        key = control.Key
                        targetX = control.ImageShape.Pin.X
                        targetY = control.ImageShape.Pin.Y
                    End If
                End If
            End If
        Next

        If isFirst = True Then
            Return Nothing
        Else
            ' Looks up the winner again through the collection's key indexer.
            Return Me(key)
        End If

    End Function

#End Region

End Class
