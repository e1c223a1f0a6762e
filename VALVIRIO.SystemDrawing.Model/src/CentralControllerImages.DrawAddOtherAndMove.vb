' Adds dropped central-controller images to this collection, makes room for them by shifting
' existing images, and draws control-wire polylines. Each add routine first picks a parent image.
' It takes X from that parent and Y from getSdoPointY or from images already placed, pastes the
' shapes through ActionMouseUpPaste, and links the result with parentChild_ConnectAdd. Output
' objects are then pasted as a chain, OutObj2 before OutObj1, each becoming the child of the image
' pasted before it. The move routines change each ImageShape Pin, refresh it and call
' clearComments, and moveObjectAddMargin also grows the canvas block counts.
Option Strict Off
Option Explicit On

Imports Belnedex.CadDrawing
Imports Belnedex.DrawingObjects

Partial Public Class CentralControllerImages
    Inherits SpgDocumentCountKeyCollectionBase(Of CentralControllerImages, CentralControllerImage)

    ''' <summary>
    ''' Places the touch screen in the same column as the controller image found from the drop
    ''' target's key. When no such image is found, nothing is pasted, AddOutObjects is skipped and
    ''' Nothing is returned.
    ''' </summary>
    Private Function drawAddTouchScreenToNotThumbnail(ByVal parentGroupKey As Integer, ByVal pastePoint As SdoPoint, ByVal activeActionShapes As SdoShapeCollection, ByVal fixedCentralController As FixedCentralController, ByVal sdoShapeDrop As SdoShape) As CentralControllerImage
        Dim newSdoGroup As New SdoShapeCollection(_tubingSystem.SdoPage)  'メモリー消費防止
        Dim newCentralControllerImage As CentralControllerImage = Nothing

        Dim newSdoPoint As SdoPoint
        'サムネール表示していない場合タッチスクリーンの配置位置は操作盤の右に配置する
        Dim newParentGroupKey As Integer = parentGroupKey
        Dim newControlWireType As ControlWireTypeKeys
        Dim pinX As Double = 0
        Dim pinY As Double = 0
        '操作盤に繋がっているタッチスクリーンを探す
        Dim parent As CentralControllerImage = SearchControllerImageKey(sdoShapeDrop.Key)
        If parent IsNot Nothing Then
            '操作盤の座標をコピーする
            newSdoGroup.Clear()
            ' The Clear above runs on the freshly created empty collection. From here the variable
            ' refers to the caller's activeActionShapes, so later changes through newSdoGroup
            ' reach that collection.
            newSdoGroup = activeActionShapes
            newControlWireType = getWireType(newSdoGroup, False)
            pinX = parent.ImageShape.Pin.X
            ' Only X comes from the parent; Y comes from getSdoPointY for the fixed controller's
            ' own key.
            pinY = getSdoPointY(fixedCentralController.Key)
            newSdoPoint = New SdoPoint(pinX, pinY)

            'タッチスクリーン
            newCentralControllerImage = ActionMouseUpPaste(_tubingSystem.SdoPage, newSdoPoint, newSdoGroup, newParentGroupKey, fixedCentralController, newControlWireType)
            parentChild_ConnectAdd(newCentralControllerImage, parent, Nothing, True)
            removeRelayInterfaceChildHorizonInterface(parent.Key)
        End If

        ' Output objects are added only when OutObj1 is set, even though AddOutObjects would also
        ' draw OutObj2.
        If fixedCentralController.OutObj1 IsNot Nothing AndAlso newCentralControllerImage IsNot Nothing Then
            AddOutObjects(fixedCentralController, newCentralControllerImage)
        End If

        Return newCentralControllerImage
    End Function

    ''' <summary>
    ''' Returns the last image pasted: OutObj1's image if set, otherwise OutObj2's, otherwise the
    ''' dropped image. Returns Nothing when no parent candidate exists. When the chosen parent is a
    ''' relay interface, the new image is spliced in above it.
    ''' </summary>
    Private Function drawAddOther(ByVal parentGroupKey As Integer, ByVal pastePoint As SdoPoint, ByVal activeActionShapes As SdoShapeCollection, ByVal fixedCentralController As FixedCentralController, ByVal sdoShapeDrop As SdoShape) As CentralControllerImage
        Dim newSdoGroup As SdoShapeCollection  'メモリー消費防止
        Dim newCentralControllerImage As CentralControllerImage = Nothing

        Dim newParentGroupKey As Integer
        Dim newParent As CentralControllerImage = Nothing
        Dim newControlWireType As ControlWireTypeKeys
        Dim newInterfaceKey As FixedCentralController = Nothing

        Dim pinX As Double = 0
        Dim pinY As Double = 0

        newParentGroupKey = parentGroupKey
        pinY = getSdoPointY(fixedCentralController.Key)
        'ドロップしたオブジェクトと同じグループの既に配置済のオブジェクトの高さで水平に配置
        'サブの操作盤・表示器を配置していない場合ドロップしたオブジェクトと同じグループにある一番高い位置にある操作盤・表示器の座標で水平に配置
        If Me.Where(Function(item As CentralControllerImage) item.IsNetRelayInterface OrElse item.Master.Category = 35003 OrElse item.IsUnknownController).Any Then
            ' Min reads the smallest Pin.Y among relay interfaces, category 35003 items and
            ' unknown controllers; for example, pins at 600 and 400 give 400. The Any guard keeps
            ' Min off an empty sequence.
            pinY = Me.Where(Function(item As CentralControllerImage) item.IsNetRelayInterface OrElse item.Master.Category = 35003 OrElse item.IsUnknownController).Min(Function(item As CentralControllerImage) item.ImageShape.Pin.Y)
        End If

        '同じグループの一番上の操作盤・表示器と同じ高さを探す
        newParent = Me.Where(Function(item As CentralControllerImage) item.IsNetRelayInterface OrElse item.Master.Category = GlobalModule.ObjectCategory_CentralControllerImage.制御_操作盤).OrderBy(Function(item As CentralControllerImage) item.ImageShape.Pin.X).OrderByDescending(Function(item As CentralControllerImage) item.ImageShape.Pin.Y).FirstOrDefault
        '同じグループの一番上の操作盤がない場合に最も近いnet中継器・NET中継器(表示器)を探す
        If newParent Is Nothing Then
            ' OrderByDescending replaces the earlier OrderBy as the primary key, so the pick is
            ' the image with the largest Pin.Y. Because the sort is stable, smaller X wins only
            ' among equal Y. The same rule applies to the relay/制御_操作盤 search above.
            newParent = Me.Where(Function(item As CentralControllerImage) item.Master.Category = GlobalModule.ObjectCategory_CentralControllerImage.表示系).OrderBy(Function(item As CentralControllerImage) item.ImageShape.Pin.X).OrderByDescending(Function(item As CentralControllerImage) item.ImageShape.Pin.Y).FirstOrDefault
        End If

        ' With no candidate, nothing is moved or pasted.
        If newParent Is Nothing Then
            newCentralControllerImage = Nothing

        Else
            ' A Y of zero or below counts as unset and becomes the parent's Y plus 200; for
            ' example, a parent at 1000 gives 1200.
            If pinY <= 0 Then
                pinY = newParent.ImageShape.Pin.Y + 200
            End If
            ' Every paste in this branch, including the output objects, reuses this X.
            pinX = newParent.ImageShape.Pin.X
            '新しい位置より右にあるオブジェクトを右に移動
            If newParent IsNot Nothing AndAlso newParent.IsManager Then
                ' Only plain children are shifted by 200. Relay interfaces, category 35003
                ' items and unknown controllers stay in place.
                For Each key As Integer In newParent.ChildKeys.Where(Function(controllerKey) Me(controllerKey).IsNetRelayInterface = False AndAlso Me(controllerKey).Master.Category <> 35003 AndAlso Not Me(controllerKey).IsUnknownController)
                    ' The filter reads Me(controllerKey) for each child key, so every child key of
                    ' the parent must exist in this collection.
                    MoveHorizon(key, 200, True)
                Next
            End If
            '操作盤の座標をコピーする
            newSdoGroup = activeActionShapes
            ' False is passed for the dropped shapes, while the output-object pastes below pass
            ' True.
            newControlWireType = getWireType(newSdoGroup, False)

            'ドロップオブジェクトの複製
            newCentralControllerImage = ActionMouseUpPaste(_tubingSystem.SdoPage, New SdoPoint(pinX, pinY), newSdoGroup, newParentGroupKey, fixedCentralController, newControlWireType)
            ' The new image is linked under the chosen parent first; the relay branch below then
            ' rewrites these keys.
            parentChild_ConnectAdd(newCentralControllerImage, newParent, Nothing, True)
            '中継器の子に中継器がある場合
            If newParent.IsNetRelayInterface Then
                '親中継器に中継器がある場合、その親中継器の子として追加した中継器を登録し、追加した中継器の子にする
                Dim parentRelayKey As Integer = 0
                ' Only the first parent key is used. Example: with A as parent of relay R and N
                ' dropped, A's child entry R becomes N, R's parents become just N, N's parent
                ' becomes A and N's children gain R, giving A→N→R.
                If newParent.ParentKeys.Any Then
                    parentRelayKey = newParent.ParentKeys(0)
                    Dim parentRelay As CentralControllerImage = Me(parentRelayKey)
                    For index As Integer = 0 To parentRelay.ChildKeys.Count - 1
                        If parentRelay.ChildKeys(index) = newParent.Key Then
                            parentRelay.ChildKeys(index) = newCentralControllerImage.Key
                            Exit For
                        End If
                    Next index
                End If
                ' Any other parent keys R had are dropped here.
                newParent.ParentKeys.Clear()
                newParent.ParentKeys.Add(newCentralControllerImage.Key)
                ' Removing N from R's children keeps the two images from being each other's child
                ' after the splice.
                If newParent.ChildKeys.Contains(newCentralControllerImage.Key) Then
                    newParent.ChildKeys.Remove(newCentralControllerImage.Key)
                End If

                newCentralControllerImage.ParentKeys.Clear()
                ' A key of 0 counts as no parent, so splicing above a top-level relay leaves N
                ' without a parent.
                If parentRelayKey > 0 Then
                    newCentralControllerImage.ParentKeys.Add(parentRelayKey)
                End If
                newCentralControllerImage.ChildKeys.Add(newParent.Key)

                '中継器にした中継器の子を右に移動する
                MoveHorizon(newParent.Key, 200, True)
            End If
            ' From here, each output object hangs under the image pasted just before it.
            newParent = newCentralControllerImage

            If fixedCentralController.OutObj2 IsNot Nothing Then
                '表示器の操作配線範囲を作成する
                newSdoGroup.Clear()
                ' The Clear above empties whatever newSdoGroup referred to, which here is the
                ' caller's activeActionShapes; the variable then points at OutObj2's shapes.
                newSdoGroup = getControllerShape(fixedCentralController.OutObj2)
                newControlWireType = getWireType(newSdoGroup, True)
                newInterfaceKey = fixedCentralController.OutObj2

                ' Each output object gets its own Y from its key but keeps the shared X.
                pinY = getSdoPointY(fixedCentralController.OutObj2.Key)

                newCentralControllerImage = ActionMouseUpPaste(_tubingSystem.SdoPage, New SdoPoint(pinX, pinY), newSdoGroup, newParentGroupKey, newInterfaceKey, newControlWireType)
                parentChild_ConnectAdd(newCentralControllerImage, newParent, Nothing, True)
                newParent = newCentralControllerImage
            End If
            ' OutObj1 hangs under OutObj2's image when both exist, otherwise under the dropped
            ' image.
            If fixedCentralController.OutObj1 IsNot Nothing Then
                newSdoGroup.Clear()
                newSdoGroup = getControllerShape(fixedCentralController.OutObj1)
                newControlWireType = getWireType(newSdoGroup, True)
                newInterfaceKey = fixedCentralController.OutObj1

                pinY = getSdoPointY(fixedCentralController.OutObj1.Key)

                newCentralControllerImage = ActionMouseUpPaste(_tubingSystem.SdoPage, New SdoPoint(pinX, pinY), newSdoGroup, newParentGroupKey, newInterfaceKey, newControlWireType)
                parentChild_ConnectAdd(newCentralControllerImage, newParent, Nothing, True)
                newParent = newCentralControllerImage
            End If
        End If

        Return newCentralControllerImage
    End Function

    ''' <summary>
    ''' Pastes OutObj2 and then OutObj1 of oldBACNet in parent's column and group. OutObj1 becomes a
    ''' child of OutObj2's image when both are set, otherwise of parent.
    ''' </summary>
    Private Sub AddOutObjects(ByVal oldBACNet As FixedCentralController, ByVal parent As CentralControllerImage)
        Dim newSdoGroup As New SdoShapeCollection(_tubingSystem.SdoPage)
        ' Computed from an empty collection; each paste below overwrites it before use.
        Dim newControlWireType As ControlWireTypeKeys = getWireType(newSdoGroup, False)
        Dim newParent As CentralControllerImage = parent
        Dim newImage As CentralControllerImage = Nothing
        Dim pinX As Double = parent.ImageShape.Pin.X
        Dim pinY As Double = 0

        If oldBACNet.OutObj2 IsNot Nothing Then
            newSdoGroup.Clear()
            newSdoGroup = getControllerShape(oldBACNet.OutObj2)
            newControlWireType = getWireType(newSdoGroup, True)
            pinY = getSdoPointY(oldBACNet.OutObj2.Key)
            newImage = ActionMouseUpPaste(_tubingSystem.SdoPage, New SdoPoint(pinX, pinY), newSdoGroup, parent.GroupKey, oldBACNet.OutObj2, newControlWireType)
            parentChild_ConnectAdd(newImage, newParent, Nothing, True)
            newParent = newImage
        End If

        If oldBACNet.OutObj1 IsNot Nothing Then
            newSdoGroup.Clear()
            newSdoGroup = getControllerShape(oldBACNet.OutObj1)
            newControlWireType = getWireType(newSdoGroup, True)
            pinY = getSdoPointY(oldBACNet.OutObj1.Key)
            newImage = ActionMouseUpPaste(_tubingSystem.SdoPage, New SdoPoint(pinX, pinY), newSdoGroup, parent.GroupKey, oldBACNet.OutObj1, newControlWireType)
            parentChild_ConnectAdd(newImage, newParent, Nothing, True)
        End If
    End Sub

    ''' <summary>
    ''' Does nothing, not even the group change, when both lengths are zero. The group key is set
    ''' before recursing, so the whole subtree gets it. Children move depth-first before the node
    ''' itself, and they still move when the node is skipped.
    ''' </summary>
    Private Sub moveObject(ByVal key As Integer, ByVal moveLengthHorizon As Double, ByVal moveLengthVertical As Double, Optional ByVal moveChild As Boolean = True, Optional ByVal moveInterfaceHorizon As Boolean = False, Optional ByVal changeGroupKey As System.Nullable(Of Integer) = Nothing)
        If moveLengthHorizon <> 0 OrElse moveLengthVertical <> 0 Then
            If changeGroupKey.HasValue Then
                Me(key).GroupKey = changeGroupKey.Value
            End If
            If moveChild AndAlso Me(key).ChildKeys.Count > 0 Then
                For Each childKey As Integer In Me(key).ChildKeys
                    moveObject(childKey, moveLengthHorizon, moveLengthVertical, moveChild, moveInterfaceHorizon, changeGroupKey)
                Next
            End If
            ' An image with IsInterfaceDrawHorizon stays put unless moveInterfaceHorizon is True.
            If moveInterfaceHorizon OrElse Not Me(key).IsInterfaceDrawHorizon Then
                Me(key).ImageShape.Pin = New SdoPoint(Me(key).ImageShape.Pin.X + moveLengthHorizon, Me(key).ImageShape.Pin.Y + moveLengthVertical)
                Me(key).ImageShape.Refresh()
                ' Runs once for each shape actually moved.
                clearComments()
            End If

        End If
    End Sub

    ''' <summary>
    ''' Shifts every image at or beyond basePoint along one axis. A nonzero horizontal length wins,
    ''' so the vertical length is ignored whenever both are nonzero.
    ''' </summary>
    Private Sub moveObjectAddMargin(ByVal basePoint As SdoPoint, ByVal moveLengthHorizon As Double, ByVal moveLengthVertical As Double)
        For Each item As CentralControllerImage In Me
            If moveLengthHorizon <> 0 Then
                ' The comparison uses >=, so an image exactly at basePoint also moves.
                If item.ImageShape.Pin.X >= basePoint.X Then
                    item.ImageShape.Pin = New SdoPoint(item.ImageShape.Pin.X + moveLengthHorizon, item.ImageShape.Pin.Y)
                    item.ImageShape.Refresh()
                End If

            ElseIf moveLengthVertical <> 0 AndAlso item.ImageShape.Pin.Y >= basePoint.Y Then
                item.ImageShape.Pin = New SdoPoint(item.ImageShape.Pin.X, item.ImageShape.Pin.Y + moveLengthVertical)
                item.ImageShape.Refresh()

            End If
        Next

        ' Block counts change by CInt(length / 200), which rounds halves to even: 200 gives 1, 300
        ' gives 2, 100 gives 0, and negative lengths shrink the count.
        If moveLengthHorizon <> 0 Then
            '右端にオブジェクトを追加
            _tubingSystem.CanvasBlockCount_X += CInt(moveLengthHorizon / 200)

        ElseIf moveLengthVertical <> 0 Then
            '下にオブジェクトを追加
            _tubingSystem.CanvasBlockCount_Y += CInt(moveLengthVertical / 200)

        End If
        clearComments()

        ' Redraws the area and all page shapes after the pins and counts change.
        _tubingSystem.RefreshDrawArea(Nothing)
        _tubingSystem.SdoPage.Shapes.RefreshAll()
    End Sub

    ''' <summary>
    ''' SpgSdoLineRegionを作成し、SdoPolylineShapeを追加する
    ''' </summary>
    ''' <param name="ControlWireTypeKey">「GlobalModule」内の「ControlWireTypeKeys.」から始まる定数
    ''' </param><param name="RectRegion">始点、終点のXY座標</param>
    Private Sub drawControlWireCentralControl(ByVal ControlWireTypeKey As Integer, ByVal RectRegion As SdoRectRegion)
        ' Builds a two-point polyline from (X1, Y1) to (X2, Y2) and hands it to the overload
        ' below.
        Dim Vertexes As New SdoPointCollection
        With Vertexes
            .Clear()
            .Add(RectRegion.X1, RectRegion.Y1)
            .Add(RectRegion.X2, RectRegion.Y2)
        End With
        drawControlWireCentralControl(ControlWireTypeKey, RectRegion, Vertexes)
    End Sub

    ''' <summary>
    ''' SpgSdoLineRegionを作成し、SdoPolylineShapeを追加する
    ''' </summary>
    ''' <param name="ControlWireTypeKey">「GlobalModule」内の「ControlWireTypeKeys.」から始まる定数
    ''' </param><param name="RectRegion">始点、終点のXY座標</param>
    ''' <param name="Vertexes">SdoPolylineの座標コレクション</param>
    Private Sub drawControlWireCentralControl(ByVal ControlWireTypeKey As Integer, ByVal RectRegion As SdoRectRegion, ByVal Vertexes As SdoPointCollection)
        Dim sdoLine As SdoShape
        ' The shape is created in 操作配線 input mode; its Tag receives the wire type only when it is
        ' a ControlWire.
        sdoLine = _tubingSystem.SpgAddSdoPolylineShape(_tubingSystem.SdoPage.Shapes, GlobalModule.InputModeTypes.操作配線, ControlWireTypeKey)

        '操作配線用のTag(ControlWire)情報の初期値を設定する
        Dim spgSdoLineTag As ControlWire = TryCast(sdoLine.Tag, ControlWire)
        ' After the tag, the region fixes the geometry: the pin is the midpoint, and width and
        ' height are absolute differences. For example, X1 100 and X2 40 give width 60 and pin X
        ' 70, whatever the corner order.
        If spgSdoLineTag IsNot Nothing Then spgSdoLineTag.Type = ControlWireTypeKey

        'RectRegion
        sdoLine.RectRegion = RectRegion
        'Pin
        sdoLine.Pin = New SdoPoint((RectRegion.X1 + RectRegion.X2) / 2, (RectRegion.Y1 + RectRegion.Y2) / 2)
        'Width
        sdoLine.Width = If(RectRegion.X1 < RectRegion.X2, RectRegion.X2 - RectRegion.X1, RectRegion.X1 - RectRegion.X2)
        'Height
        sdoLine.Height = If(RectRegion.Y1 < RectRegion.Y2, RectRegion.Y2 - RectRegion.Y1, RectRegion.Y1 - RectRegion.Y2)
        'Vertexes
        sdoLine.Vertexes.Clear()
        ' Clear empties the shape's previous vertex list before the passed Vertexes are assigned.
        sdoLine.Vertexes = Vertexes
        'VertexCornerType
        sdoLine.VertexCornerType = SdoVertexCornerTypes.角
        'LineWidth
        sdoLine.LineWidth = 8.0!
        'LinePrintWidth初期化
        sdoLine.LinePrintWidth.Items.Clear()
        'LineStyle
        sdoLine.LineStyle = System.Drawing.Drawing2D.DashStyle.Solid
        'MoveLocked
        sdoLine.MoveLocked = True
        'SizeLocked
        sdoLine.SizeLocked = True
        'レイヤー
        sdoLine.ZOrder(1)
        ' The wire is locked against moving and resizing, drawn solid at width 8 with square
        ' corners, placed by ZOrder(1), then refreshed so the page shows it.
        sdoLine.Refresh()
    End Sub
End Class
