' Places new central-controller images on the drawing page and links them into their group's
' parent/child chain. Each draw routine picks a pin point from existing images in 200-unit row and
' column steps. It may shift rows or columns with MoveObjectAddRow or MoveHorizon to make room,
' then pastes the shapes through ActionMouseUpPaste. It then calls parentChild_ConnectAdd with the
' new image, its parent and an optional next image, so pasting must come before connecting.
' addControllerImageItem builds a collection entry from the first shape of a cancel-shapes event.
Imports System.Drawing
Imports Belnedex.DrawingObjects

Partial Public Class CentralControllerImages
    Inherits SpgDocumentCountKeyCollectionBase(Of CentralControllerImages, CentralControllerImage)

    ''' <summary>
    ''' Add method item
    ''' </summary>
    ''' <returns>CentralControllerImage</returns>
    Private Function addControllerImageItem(ByVal groupKey As Integer, ByVal point As SdoPoint, ByVal fixedCentralController As FixedCentralController, ByVal parentConnectWireType As GlobalModule.ControlWireTypeKeys, ByVal sdoShapeCollection As SdoShapeCollection, ByVal eventArgs As SdoCancelShapesEventArgs) As CentralControllerImage
        Dim controllerImage As CentralControllerImage
        Dim centralControllerImageItem As CentralControllerImage = Nothing

        ' When the event carries no shapes, nothing is created and the caller receives Nothing.
        If eventArgs.ShapeList.Any = False Then
            Return centralControllerImageItem
        End If

        ' Add() creates the entry in this collection, and the following settings bind it to the
        ' first event shape. That shape must be an SdoImageShape or the CType fails.
        controllerImage = Add()
        With controllerImage
            .ImageShape = CType(eventArgs.ShapeList.First, SdoImageShape)
            .ImageShape.Pin = point
            .ImageShapeKey = .ImageShape.Key
            .Master = fixedCentralController
            .MasterKey = fixedCentralController.Key

            ' Each new entry starts with empty parent and child key lists; links are added
            ' afterwards through parentChild_ConnectAdd.
            .GroupKey = groupKey
            .ParentKeys = New List(Of Integer)
            .ChildKeys = New List(Of Integer)
            If ChildCount(groupKey, False) = 1 Then
                .ParentKeys.Clear()
            End If
            .ParentConnectWireType = parentConnectWireType

            ' RefreshIsFlag runs after Master and the keys are assigned and before IsManager is
            ' read below.
            .RefreshIsFlag()

            ' Only manager images stay movable and resizable; every other image is locked in
            ' place.
            If .IsManager = False Then
                .ImageShape.MoveLocked = True
                .ImageShape.SizeLocked = True
            End If
            .ImageShape.Refresh()
        End With
        ' On this path the result variable is still Nothing, so the newly added entry is what gets
        ' returned.
        If centralControllerImageItem Is Nothing Then
            centralControllerImageItem = controllerImage
        End If

        Return centralControllerImageItem

    End Function

    ''' <summary>
    ''' Add Method item thumbnail
    ''' </summary>
    ''' <remarks>
    ''' Note : 縮圖 新增 CC
    ''' </remarks>
    Private Function drawAddThumbnail(ByVal parentGroup As ThumbnailImageGroup, ByVal pastePoint As SdoPoint, _
        ByVal activeActionShapes As SdoShapeCollection, ByVal fixedCentralController As FixedCentralController, _
        ByVal sdoShapeDrop As SdoShape) As CentralControllerImage

        Dim centralControllerImageItem As CentralControllerImage = Nothing
        Dim sdoPoint As SdoPoint
        Dim sdoShapeAddCollection As New SdoShapeCollection(_tubingSystem.SdoPage)
        Dim groupKey As Integer = parentGroup.Key
        Dim controlWireType As GlobalModule.ControlWireTypeKeys
        Dim addMaster As FixedCentralController = Nothing
        Dim preAddKey As Integer = 0
        ' All images of one thumbnail share a single column X derived from the group's left edge.
        ' Each step below replaces the initial Y.
        Dim sdoPointX As Double = Me.getThumbnailBaseX(parentGroup.MinX)
        Dim sdoPointY As Double = parentGroup.Items(0).Y + 300 + 100
        ' Four fixed steps add, in order, the inside interface, the controller itself, OutObj2 and
        ' OutObj1. Missing optional parts are skipped, and each added image becomes the parent of
        ' the next, forming a vertical chain.
        For i As Integer = 0 To 3
            Select Case i
                Case 0
                    If fixedCentralController.InsideIF Is Nothing Then Continue For
                    sdoShapeAddCollection.Clear()
                    sdoShapeAddCollection = Me.getControllerShape(fixedCentralController.InsideIF)
                    ' The second getWireType argument is False for the inside interface and the
                    ' controller, and True for both outer objects.
                    controlWireType = Me.getWireType(sdoShapeAddCollection, False)
                    addMaster = fixedCentralController.InsideIF
                    sdoPointY = Me.getSdoPointY(fixedCentralController.InsideIF.Key)
                Case 1
                    sdoShapeAddCollection.Clear()
                    sdoShapeAddCollection = activeActionShapes
                    controlWireType = Me.getWireType(sdoShapeAddCollection, False)
                    addMaster = fixedCentralController
                    sdoPointY = Me.getSdoPointY(fixedCentralController.Key)

                    Dim controllerType As CONTROLLER_TYPE_ENUM = CentralControllerImage.CheckControllerType(addMaster.Key)
                    ' Relay and BACNet controllers take the row of the highest existing relay or
                    ' BACnet image (smallest pin Y). For example, existing ones at Y 900 and 700
                    ' place the new one at 700.
                    If (addMaster.RelayFlag = True OrElse controllerType = CONTROLLER_TYPE_ENUM.BACNet) Then
                        Dim relay = From item As CentralControllerImage In Me Where item.IsNetRelayInterface = True OrElse item.IsBACNet = True
                        If relay.Any = True Then
                            sdoPointY = relay.Min(Function(item) item.ImageShape.Pin.Y)
                        End If
                    End If

                    ' When a manager image already exists, a 200-unit row is opened starting 100
                    ' above the target Y before the new manager is pasted.
                    If controllerType = CONTROLLER_TYPE_ENUM.Manager Then
                        Dim manager = From item As CentralControllerImage In Me Where item.IsManager = True

                        If manager.Any = True Then
                            MoveObjectAddRow(sdoPointY - 100, 200)
                        End If
                    End If

                Case 2
                    If fixedCentralController.OutObj2 Is Nothing Then Continue For
                    sdoShapeAddCollection.Clear()
                    sdoShapeAddCollection = Me.getControllerShape(fixedCentralController.OutObj2)
                    controlWireType = Me.getWireType(sdoShapeAddCollection, True)
                    addMaster = fixedCentralController.OutObj2
                    sdoPointY = Me.getSdoPointY(fixedCentralController.OutObj2.Key)
                Case 3
                    If fixedCentralController.OutObj1 Is Nothing Then Continue For
                    sdoShapeAddCollection.Clear()
                    sdoShapeAddCollection = Me.getControllerShape(fixedCentralController.OutObj1)
                    controlWireType = Me.getWireType(sdoShapeAddCollection, True)
                    addMaster = fixedCentralController.OutObj1
                    sdoPointY = Me.getSdoPointY(fixedCentralController.OutObj1.Key)
            End Select

            sdoPoint = New SdoPoint(sdoPointX, sdoPointY)
            centralControllerImageItem = ActionMouseUpPaste(_tubingSystem.SdoPage, sdoPoint, sdoShapeAddCollection, groupKey, addMaster, controlWireType)
            ' Linking happens only once the group holds more than one image. preAddKey holds the
            ' key of the image added in the previous step, so the new image is connected beneath
            ' it with no next image.
            If Me.ChildCount(groupKey, False) > 1 Then
                Dim preController As CentralControllerImage = SearchControllerKey(preAddKey)
                Dim nextController As CentralControllerImage = Nothing

                parentChild_ConnectAdd(centralControllerImageItem, preController, nextController, True)

            End If
            preAddKey = centralControllerImageItem.Key
        Next

        ' The result is the group's manager image, or Nothing when it has none, rather than the
        ' last image added.
        Dim drawManager As CentralControllerImage
        drawManager = (From item As CentralControllerImage In Me Where item.GroupKey = groupKey AndAlso item.IsManager = True).FirstOrDefault

        Return drawManager
    End Function


    Private Function drawAddScheduleTimerToThumbnail(ByVal parentGroup As ThumbnailImageGroup, ByVal pastePoint As SdoPoint, _
        ByVal activeActionShapes As SdoShapeCollection, ByVal fixedCentralController As FixedCentralController, _
        ByVal sdoShapeDrop As SdoShape) As CentralControllerImage
        Dim resultcc As CentralControllerImage

        ' Delegates to drawAddController using the group key; the paste point and drop shape are
        ' passed along unchanged.
        Dim addController_ConnectScheduleTimer = drawAddController(parentGroup.Key, pastePoint, activeActionShapes, fixedCentralController, sdoShapeDrop)

        resultcc = addController_ConnectScheduleTimer


        Return resultcc
    End Function

    ''' <summary>
    ''' Inserts a controller into the group's vertical chain and returns the pasted image.
    ''' </summary>
    Private Function drawAddController(ByVal parentGroupKey As Integer, ByVal pastePoint As SdoPoint, _
        ByVal activeActionShapes As SdoShapeCollection, ByVal fixedCentralController As FixedCentralController, _
        ByVal sdoShapeDrop As SdoShape) As CentralControllerImage


        Dim centralControllerImageItem As CentralControllerImage = Nothing
        Dim sdoPoint As SdoPoint
        Dim sdoShapeAddCollection As New SdoShapeCollection(_tubingSystem.SdoPage)
        Dim groupKey As Integer = parentGroupKey
        Dim controlWireType As GlobalModule.ControlWireTypeKeys
        Dim sdoPointX As Double = 0
        Dim sdoPointY As Double = 0

        Dim parentcontroller As CentralControllerImage = Nothing
        Dim childcontroller As CentralControllerImage = Nothing
        Dim parentKey As Integer = 0
        Dim isCheck As Boolean = False


        ' The search starts from the group's topmost parent, which must exist because its Key is
        ' read immediately.
        parentcontroller = SearchParentMost(parentGroupKey)
        parentKey = parentcontroller.Key

        ' When isCheckExistsManagerUp holds for the top image, the new image goes above it, at Y
        ' 700 in the same column. Rows are shifted by 200 first if the top image sits at Y 800 or
        ' less. The new image is connected with no parent and the old top as its next image.
        If isCheckExistsManagerUp(parentcontroller) = True Then

            If parentcontroller.ImageShape.Pin.Y <= 800 Then
                MoveObjectAddRow(parentcontroller.ImageShape.Pin.Y, 200)
            End If
            sdoPointX = parentcontroller.ImageShape.Pin.X
            sdoPointY = 700
            sdoShapeAddCollection.Clear()
            sdoShapeAddCollection = activeActionShapes
            controlWireType = Me.getWireType(sdoShapeAddCollection, False)
            sdoPoint = New SdoPoint(sdoPointX, sdoPointY)

            centralControllerImageItem = ActionMouseUpPaste(_tubingSystem.SdoPage, sdoPoint, sdoShapeAddCollection, groupKey, fixedCentralController, controlWireType)


            parentChild_ConnectAdd(centralControllerImageItem, Nothing, parentcontroller, True)

        Else


            ' Otherwise the loop walks down the chain, looking on each pass for the first child
            ' drawn below the current parent. A child failing isCheckExistsManagerUp becomes the
            ' new parent and the walk continues. A child passing it stops the walk and becomes the
            ' next image; if it sits exactly 200 below the parent, its rows are shifted by 200 and
            ' the same parent is checked again.
            Do

                parentcontroller = SearchControllerKey(parentKey)
                If parentcontroller.ChildKeys.Count = 0 Then
                    childcontroller = Nothing
                    Exit Do
                End If
                isCheck = False
                For Each childKey As Integer In Me.Item(parentcontroller.Key).ChildKeys
                    childcontroller = SearchControllerKey(childKey)
                    If parentcontroller.ImageShape.Pin.Y < childcontroller.ImageShape.Pin.Y Then
                        If isCheckExistsManagerUp(childcontroller) Then
                            If childcontroller.ImageShape.Pin.Y = parentcontroller.ImageShape.Pin.Y + 200 Then

                                MoveObjectAddRow(childcontroller.ImageShape.Pin.Y, 200)
                                isCheck = True
                            Else
                                Exit For
                            End If
                        Else
                            parentKey = childcontroller.Key
                            isCheck = True
                        End If
                        Exit For
                    Else
                        ' Children at or above the parent are ignored. If none lies below,
                        ' childcontroller ends as Nothing and the new image is connected with no
                        ' next image.
                        childcontroller = Nothing
                    End If
                Next

                If isCheck = False Then
                    Exit Do
                End If
            Loop

            If parentcontroller Is Nothing = False Then
                sdoPointX = parentcontroller.ImageShape.Pin.X
                ' The new image takes the row directly under the parent; for example, a parent at
                ' (400, 900) places it at (400, 1100).
                sdoPointY = parentcontroller.ImageShape.Pin.Y + 200

                ' A manager already on that row, or a row at or beyond getSdoPointY for the
                ' Manager type, pushes rows down by 200 before pasting.
                For Each item As CentralControllerImage In Me
                    If item.ImageShape.Pin.Y = sdoPointY AndAlso item.IsManager = True Then
                        MoveObjectAddRow(sdoPointY, 200)
                    End If
                Next

                If sdoPointY >= Me.getSdoPointY(CONTROLLER_TYPE_ENUM.Manager) Then
                    MoveObjectAddRow(sdoPointY, 200)
                End If

                sdoShapeAddCollection.Clear()
                sdoShapeAddCollection = activeActionShapes
                controlWireType = Me.getWireType(sdoShapeAddCollection, False)
                sdoPoint = New SdoPoint(sdoPointX, sdoPointY)

                centralControllerImageItem = ActionMouseUpPaste(_tubingSystem.SdoPage, sdoPoint, sdoShapeAddCollection, groupKey, fixedCentralController, controlWireType)

                ' The new image is connected between the parent and the child found by the walk,
                ' and that child may be Nothing.
                parentChild_ConnectAdd(centralControllerImageItem, parentcontroller, childcontroller, True)

            End If

        End If


        Return centralControllerImageItem
    End Function

    ''' <summary>
    ''' Adds a schedule timer attached to the dropped-on image and offsets it diagonally from that
    ''' image.
    ''' </summary>
    Private Function drawAddScheduleTimerToNotThumbnail(ByVal parentGroupKey As Integer, ByVal pastePoint As SdoPoint, _
        ByVal activeActionShapes As SdoShapeCollection, ByVal fixedCentralController As FixedCentralController, _
        ByVal sdoShapeDrop As SdoShape) As CentralControllerImage


        Dim centralControllerImageItem As CentralControllerImage = Nothing
        Dim sdoPoint As SdoPoint
        Dim sdoShapeAddCollection As New SdoShapeCollection(_tubingSystem.SdoPage)
        Dim groupKey As Integer = parentGroupKey
        Dim controlWireType As GlobalModule.ControlWireTypeKeys
        ' The drop shape must belong to an image in this collection, and that image becomes the
        ' timer's parent.
        Dim groupimage As CentralControllerImage = SearchControllerImageKey(sdoShapeDrop.Key)
        ' The final position is one column right and one row up from the drop target; for example,
        ' a target at (1000, 900) gives (1200, 700).
        Dim sdoPointX = groupimage.ImageShape.Pin.X + 200
        Dim sdoPointY = groupimage.ImageShape.Pin.Y - 200

        sdoShapeAddCollection.Clear()
        sdoShapeAddCollection = activeActionShapes
        ' The wire type is fixed to schedule-timer wiring instead of being read from the shapes.
        controlWireType = GlobalModule.ControlWireTypeKeys.CentralControl_ScheduleTimerWiring
        sdoPoint = New SdoPoint(sdoPointX, sdoPointY)
        ' The paste uses the drop shape's own pin. The image is moved to the computed point only
        ' after it is connected and flagged as horizontal.
        centralControllerImageItem = ActionMouseUpPaste(_tubingSystem.SdoPage, sdoShapeDrop.Pin, sdoShapeAddCollection, _
                                                groupKey, fixedCentralController, controlWireType)
        parentChild_ConnectAdd(centralControllerImageItem, groupimage, Nothing, True)



        centralControllerImageItem.IsScheduleTimerDrawHorizon = True
        centralControllerImageItem.ImageShape.Pin = sdoPoint
        Return centralControllerImageItem
    End Function

    ''' <summary>
    ''' Adds an interface laid out horizontally to the right of the dropped-on image or of its
    ''' existing horizontal interfaces.
    ''' </summary>
    Private Function drawAddInterfaceHorizonToNotThumbnail(ByVal parentGroupKey As Integer, ByVal pastePoint As SdoPoint, _
        ByVal activeActionShapes As SdoShapeCollection, ByVal fixedCentralController As FixedCentralController, _
        ByVal sdoShapeDrop As SdoShape) As CentralControllerImage

        Dim centralControllerImageItem As CentralControllerImage = Nothing
        Dim sdoPoint As SdoPoint
        Dim sdoShapeAddCollection As New SdoShapeCollection(_tubingSystem.SdoPage)
        Dim groupKey As Integer = parentGroupKey
        Dim controlWireType As GlobalModule.ControlWireTypeKeys
        ' The defaults are the shared horizontal interface column and the drop target's row.
        Dim sdoPointX = _interfaceHorizonX
        Dim sdoPointY = sdoShapeDrop.Pin.Y

        sdoShapeAddCollection.Clear()
        sdoShapeAddCollection = activeActionShapes
        controlWireType = Me.getWireType(sdoShapeAddCollection, False)
        Dim image As CentralControllerImage = SearchControllerImageKey(sdoShapeDrop.Key)

        ' A net relay interface is replaced by its touch-screen or old BACnet child when it has
        ' one. Otherwise every image with the same RS-485 join value, itself included, is searched
        ' for such a child.
        If image.IsNetRelayInterface Then

            Dim tsInterface = (From item As CentralControllerImage In Me Where item.IsTouchScreen OrElse item.IsOldBacNet).Select(Function(item) item.Key).ToList
            Dim tsController = (From childKey In image.ChildKeys
                                Where tsInterface.Contains(childKey)
                                Select Me(childKey)).FirstOrDefault
            If tsController Is Nothing AndAlso _joinRs485Setting.ContainsKey(image.Key) Then
                Dim joinWireKey As Integer = _joinRs485Setting(image.Key)
                Dim rs485Interface = From keyValue In _joinRs485Setting
                                     Where keyValue.Value = joinWireKey
                                     Select Me(keyValue.Key)
                For Each item As CentralControllerImage In rs485Interface
                    tsController = (From childKey In item.ChildKeys
                                    Where tsInterface.Contains(childKey)
                                    Select Me(childKey)).FirstOrDefault
                    If tsController IsNot Nothing Then
                        Exit For
                    End If
                Next

                If tsController IsNot Nothing Then image = tsController
            End If
        End If

        ' A touch-screen or old BACnet target is swapped for its first parent, whose row is then
        ' used. ParentKeys must not be empty here, or the index fails.
        If image.IsTouchScreen OrElse image.IsOldBacNet Then
            image = SearchControllerKey(image.ParentKeys(0))
            sdoPointY = image.ImageShape.Pin.Y
        End If
        ' If the target already has horizontal interfaces, the new one goes one column right of
        ' the child-most of them, on the same row. Otherwise, an interface target gets the next
        ' column.
        Dim interfaceHorizon = SearchChildMostInterfaceDrawHorizon(image.Key)
        If interfaceHorizon IsNot Nothing Then
            image = SearchControllerKey(interfaceHorizon.Key)
            sdoPointX = interfaceHorizon.ImageShape.Pin.X + 200
            sdoPointY = interfaceHorizon.ImageShape.Pin.Y
        Else
            If image.IsInterface Then
                sdoPointX = image.ImageShape.Pin.X + 200
            End If
        End If

        sdoPoint = New SdoPoint(sdoPointX, sdoPointY)

        centralControllerImageItem = ActionMouseUpPaste(_tubingSystem.SdoPage, sdoPoint, sdoShapeAddCollection, groupKey, fixedCentralController, controlWireType)

        parentChild_ConnectAdd(centralControllerImageItem, image, Nothing, True)

        centralControllerImageItem.IsInterfaceDrawHorizon = True
        ' Canvas width is counted in 200-unit blocks. For example, X 2150 needs Ceiling(10.75) =
        ' 11 blocks, and the canvas grows and redraws only when that exceeds the current count.
        Dim X As Integer = Math.Ceiling(sdoPointX / 200)

        If _tubingSystem.CanvasBlockCount_X < X Then
            _tubingSystem.CanvasBlockCount_X = X
            _tubingSystem.RefreshDrawArea(Nothing)
            _tubingSystem.SdoPage.Shapes.RefreshAll()
        End If
        Return centralControllerImageItem
    End Function

    ''' <summary>
    ''' Adds a touch screen to a thumbnail group, optionally preceded by its inside interface, and
    ''' returns the last pasted image.
    ''' </summary>
    Private Function drawAddTouchScreenToThumbnail(ByVal parentGroupKey As Integer, ByVal pastePoint As SdoPoint, _
        ByVal activeActionShapes As SdoShapeCollection, ByVal fixedCentralController As FixedCentralController, _
        ByVal sdoShapeDrop As SdoShape) As CentralControllerImage

        Dim centralControllerImageItem As CentralControllerImage = Nothing
        Dim groupKey As Integer = parentGroupKey
        Dim hasMoveHorizon As Boolean = False
        ' The lowest non-touch-screen image in the group (largest pin Y) is the default anchor; if
        ' there is none, the result is Nothing.
        Dim firstController = (From item As CentralControllerImage In Me Where item.GroupKey = groupKey AndAlso item.IsTouchScreen = False AndAlso item.IsOldBacNet = False Order By item.ImageShape.Pin.Y Descending).FirstOrDefault
        Dim addParentImage As CentralControllerImage
        If firstController Is Nothing Then Return centralControllerImageItem
        addParentImage = Nothing
        ' A manager, controller or schedule-timer anchor takes the touch screen directly. For a
        ' manager, its non-touch-screen children are first shifted 200 left with MoveHorizon.
        If firstController.IsManager OrElse firstController.IsController OrElse firstController.IsScheduleTimer Then
            addParentImage = firstController

            If addParentImage IsNot Nothing AndAlso addParentImage.IsManager Then
                For Each childKey In addParentImage.ChildKeys.Where(Function(item) Me(item).IsTouchScreen = False AndAlso Me(item).IsOldBacNet = False)
                    MoveHorizon(childKey, -200, True)
                Next
            End If
            hasMoveHorizon = True
        End If

        ' Otherwise the first group image with no touch-screen or old BACnet child is chosen.
        ' Images in the RS-485 join settings whose image already has such a child are also
        ' excluded. If none remain, the lowest image is used and the interface path is forced.
        If addParentImage Is Nothing Then
            Dim controller = From item In Me Where item.GroupKey = groupKey AndAlso item.IsTouchScreen = False AndAlso item.IsOldBacNet = False
            Dim relayTs = From item In controller Where item.ChildKeys.Where(Function(childKey) Me(childKey).IsTouchScreen = True OrElse Me(childKey).IsOldBacNet = True).Any = True
            If relayTs.Any Then
                controller = controller.Except(relayTs)
            End If
            Dim rs485 = From item In controller Where JoinRs485Setting.ContainsKey(item.Key)
            If rs485.Any Then
                Dim key As Integer = JoinRs485Setting(rs485.First.Key)
                Dim rs485Controller = From keyValue In JoinRs485Setting _
                                      Where Me(keyValue.Key).ChildKeys.Where(Function(childKey) Me(childKey).IsTouchScreen = True OrElse Me(childKey).IsOldBacNet = True).Any = True _
                                      Select Me(keyValue.Key)
                If rs485Controller.Any Then
                    controller = controller.Except(rs485Controller)
                End If
            End If

            If controller.Any Then
                addParentImage = controller.First
            Else
                hasMoveHorizon = True
                addParentImage = firstController
            End If
        End If

        If addParentImage IsNot Nothing Then

            Dim sdoPointX = addParentImage.ImageShape.Pin.X
            Dim sdoPointY As Double = 0
            Dim sdoShapeAddCollection As New SdoShapeCollection(_tubingSystem.SdoPage)
            Dim controlWireType As GlobalModule.ControlWireTypeKeys


            ' On the forced path with an inside interface, that interface is pasted first under
            ' the anchor and then becomes the touch screen's parent.
            If hasMoveHorizon AndAlso fixedCentralController.InsideIF IsNot Nothing Then
                sdoShapeAddCollection.Clear()
                sdoShapeAddCollection = getControllerShape(fixedCentralController.InsideIF)
                controlWireType = getWireType(sdoShapeAddCollection, False)

                Dim interfaceController As FixedCentralController = fixedCentralController.InsideIF
                sdoPointX = addParentImage.ImageShape.Pin.X
                sdoPointY = Me.getSdoPointY(fixedCentralController.InsideIF.Key)

                ' The interface's row follows the highest relay or BACnet image. It shifts one
                ' column right when any image already occupies the column 200 to the right of the
                ' anchor.
                Dim relayIfs = From item As CentralControllerImage In Me Where item.IsNetRelayInterface = True OrElse item.IsBACNet = True
                If relayIfs.Any = True Then
                    sdoPointY = relayIfs.Min(Function(item) item.ImageShape.Pin.Y)
                End If

                If Me.Any(Function(item As CentralControllerImage) item.ImageShape.Pin.X = addParentImage.ImageShape.Pin.X + 200) Then
                    sdoPointX = addParentImage.ImageShape.Pin.X + 200
                End If
                centralControllerImageItem = ActionMouseUpPaste(_tubingSystem.SdoPage, New SdoPoint(sdoPointX, sdoPointY), sdoShapeAddCollection, parentGroupKey, _
                                                                interfaceController, controlWireType)
                parentChild_ConnectAdd(centralControllerImageItem, addParentImage, Nothing, True)
                addParentImage = centralControllerImageItem
            End If

            sdoShapeAddCollection.Clear()
            sdoShapeAddCollection = activeActionShapes
            controlWireType = getWireType(sdoShapeAddCollection, False)
            sdoPointX = addParentImage.ImageShape.Pin.X
            ' The touch screen sits in its parent's column, at the Y that getSdoPointY gives for
            ' its own key.
            sdoPointY = Me.getSdoPointY(fixedCentralController.Key)

            centralControllerImageItem = ActionMouseUpPaste(_tubingSystem.SdoPage, New SdoPoint(sdoPointX, sdoPointY), sdoShapeAddCollection, parentGroupKey, _
                                                            fixedCentralController, controlWireType)

            parentChild_ConnectAdd(centralControllerImageItem, addParentImage, Nothing, True)
        End If

        ' Outer objects are added after the touch screen, based on the last pasted image.
        If fixedCentralController.OutObj1 IsNot Nothing Then
            AddOutObjects(fixedCentralController, centralControllerImageItem)
        End If

        Return centralControllerImageItem
    End Function

End Class
