' Pastes a central-controller image onto the drawing page and provides lookup helpers for the
' controller images held in this collection. getControllerShape builds a one-image shape
' collection from a FixedCentralController. ActionMouseUpPaste copies those shapes onto the page
' through PasteActionSub, which raises the adding handler that snaps the pasted block to a
' 200-unit grid cell centre; it then registers the new image with addControllerImageItem and
' clears the comments. The remaining helpers compute per-group type counts, default Y positions
' per controller type, wire types and new RS485 group numbers, and move chains of images
' vertically, sharing _tubingSystem, _joinRs485Setting and the collection itself.
Option Strict Off
Option Explicit On
Imports Belnedex.DrawingObjects
Imports Belnedex.CadDrawing
Imports System.IO
Imports Microsoft.VisualBasic
Imports MELRERO.Common.Utility
Partial Public Class CentralControllerImages
    Inherits SpgDocumentCountKeyCollectionBase(Of CentralControllerImages, CentralControllerImage)

#Region "フィールド定義"
#End Region

#Region "バックチェンジ中継器移動対象の子ノードを取得する"
    ''' <summary>
    ''' Moves every image listed as connected to parentControllerKey onto baseY, keeping its X. For
    ''' moved items that have child keys, it calls itself with the moved item's key, so images
    ''' reached through ParentKeys chains below it are moved as well.
    ''' </summary>
    Private Function resetInterface(ByVal parentControllerKey As Integer, ByVal baseY As Double, Optional ByVal isFirst As Boolean = True) As Boolean
        ' 親コントローラに接続されたコントローライメージを取得する
        Dim history = From item In Me Where item.ParentKeys.Contains(parentControllerKey)

        ' 対象がない場合は終了する
        If isFirst AndAlso Not history.Any Then
            ' Recursive calls also take the default isFirst of True, but their return values are
            ' discarded, so only the top-level result matters.
            Return False
        End If

        For Each item As CentralControllerImage In history
            ' 移動先座標を設定する
            item.ImageShape.Pin = New SdoPoint(item.ImageShape.Pin.X, baseY)
            For Each childKey In item.ChildKeys
                resetInterface(item.Key, baseY)
            Next
        Next
        Return True
    End Function

    ''' <summary>
    ''' PC, HUB, TOUCHSCREEN, OldBaCNet and RELAYIF hold 1 if the group has any such item, otherwise
    ''' 0. MANAGER holds a real count, and CONTROLLER holds what is left of the group total.
    ''' Example: 10 items with 2 PCs, 1 hub and 3 managers give PC=1, HUB=1, MANAGER=3,
    ''' CONTROLLER=10-2-1-3=4.
    ''' </summary>
    Private Function getControllerCounts(ByVal groupKey As Integer) As Dictionary(Of ControllerTypes, Integer)
        ' ContorollerType, usedCounf(0:未使用, 1:使用中)
        Dim result As New Dictionary(Of ControllerTypes, Integer)
        result.Add(ControllerTypes.PC, 0)
        result.Add(ControllerTypes.HUB, 0)
        result.Add(ControllerTypes.TOUCHSCREEN, 0)
        result.Add(ControllerTypes.RELAYIF, 0)
        result.Add(ControllerTypes.MANAGER, 0)
        result.Add(ControllerTypes.CONTROLLER, 0)
        result.Add(ControllerTypes.OldBaCNet, 0)

        ' A deferred query, so each following Count re-filters the collection.
        Dim groupItems = From item In Me Where item.IsGroupChild AndAlso item.GroupKey = groupKey
        Dim cnt As Integer = groupItems.Count
        Dim n As Integer
        n = (From item In groupItems Where item.IsPC).Count
        If n > 0 Then
            result(ControllerTypes.PC) = 1
            cnt -= n
        End If

        n = (From item In groupItems Where item.IsHubSwitch).Count
        If n > 0 Then
            result(ControllerTypes.HUB) = 1
            cnt -= n
        End If

        n = (From item In groupItems Where item.IsTouchScreen).Count
        If n > 0 Then
            result(ControllerTypes.TOUCHSCREEN) = 1
            cnt -= n
        End If

        n = (From item In groupItems Where item.IsOldBacNet).Count
        If n > 0 Then
            result(ControllerTypes.OldBaCNet) = 1
            cnt -= n
        End If

        ' 20200414 UPDATE START
        n = (From item In groupItems Where
             item.IsNetRelayInterface OrElse item.Master.Category = 35003 OrElse CentralControllerImage.CheckControllerType(item.Master.Key) = CONTROLLER_TYPE_ENUM.Other OrElse item.IsUnknownController).Count
        ' 20200414 UPDATE END
        If n > 0 Then
            result(ControllerTypes.RELAYIF) = 1
            cnt -= n
        End If

        result(ControllerTypes.MANAGER) = (From item In groupItems Where item.IsManager).Count

        ' 20200706 インターフェース値採番ロジックの修正
        ' マネージャ数にスケジュールタイマの数のうち親にマネージャがコネクトしているものを加算
        result(ControllerTypes.MANAGER) += (From item In groupItems Where
        item.IsScheduleTimerDrawHorizon AndAlso (From key In item.ParentKeys Where Me(key).IsManager).Any).Count

        ' コントローラ数
        cnt -= result(ControllerTypes.MANAGER)
        ' Every category subtraction above feeds into this remainder.
        result(ControllerTypes.CONTROLLER) = cnt

        Return result
    End Function

    ''' <summary>
    ''' 「Controller」のイメージ中心クリックで生成されるシェイプコレクション
    ''' </summary>
    ''' <param name="baseObject"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function getControllerShape(ByVal baseObject As Object) As SdoShapeCollection
        ' Stays Nothing when no shape was produced, so callers must check for it.
        getControllerShape = Nothing
        Dim controllerShapeList = GetUserShapesAndSetInputModeAndLayer(baseObject)
        If controllerShapeList.Count > 0 Then
            getControllerShape = Nothing
            ' The result is a fresh collection on the helper collection's page, filled by
            ' importing the shapes.
            getControllerShape = New SdoShapeCollection(controllerShapeList.Page)
            getControllerShape.Import(controllerShapeList)
        End If
    End Function

    Private Function GetUserShapesAndSetInputModeAndLayer(ByVal baseObject As Object) As SdoShapeCollection
        GetUserShapesAndSetInputModeAndLayer = New SdoShapeCollection(Nothing)
        With _tubingSystem
            ' The image is added at the origin into the returned collection. Its Tag keeps
            ' baseObject so that the adding handler (GetObjectType) and getWireType (cast to
            ' FixedCentralController) can read it later.
            Dim addImage = CType(.SpgAddSdoImageShape(GetUserShapesAndSetInputModeAndLayer, New SdoPoint(0, 0), CType(baseObject, FixedCentralController).ImageName, ObjectTypeKeys.マルチコントローラ, ReservedLayerKeys.Unit, False), SdoShape)
            addImage.Tag = baseObject
            ' Changes the page's active layer after the image is added.
            .SdoPage.ActiveLayerKey = 12
        End With

    End Function

    Private Function ActionMouseUpPaste(ByVal page As SdoPage, ByVal pastePoint As SdoPoint, ByVal activeActionShapes As SdoShapeCollection, ByVal groupKey As Integer, ByVal fixedCentralController As FixedCentralController, ByVal parentConnectWireType As ControlWireTypeKeys) As CentralControllerImage
        ActionMouseUpPaste = Nothing

        With activeActionShapes
            If .Count > 0 Then
                Dim pasteLayerList As New List(Of SdoLayer)
                Dim pasteShapeList As New SdoShapeList
                Dim shapeList As New SdoShapeList
                ' PasteActionSub takes an SdoShapeList, so the collection is copied into one
                ' first.
                For Each item As SdoShape In activeActionShapes
                    shapeList.Add(item)
                Next

                Dim undoBuffer = page.UndoBuffers.Create
                Dim offsetPoint = New SdoPoint(pastePoint.X, pastePoint.Y)
                ' cancelEventArgs is Nothing when the add was cancelled and its shapes removed;
                ' addControllerImageItem receives it either way.
                Dim cancelEventArgs = PasteActionSub(page, shapeList, offsetPoint, undoBuffer, Nothing, pasteLayerList, pasteShapeList)
                ActionMouseUpPaste = addControllerImageItem(groupKey, pastePoint, fixedCentralController,
                                                               parentConnectWireType, activeActionShapes, cancelEventArgs)
                ' Every comment on the page is removed after each paste.
                clearComments()

            End If
        End With
    End Function

    ''' <summary>
    ''' Copies the source shapes onto the page and fills the caller's pasteLayerList and
    ''' pasteShapeList with the new layers and shapes. It then runs the adding handler, and on
    ''' cancel removes everything it added and returns Nothing.
    ''' </summary>
    Private Function PasteActionSub(ByVal page As SdoPage, ByVal sourceShapeList As SdoShapeList, ByVal baseOffset As SdoPoint, ByVal undoBuffer As SdoUndoBuffer,
                                    ByVal argument As Object,
                                    ByVal pasteLayerList As List(Of SdoLayer), ByVal pasteShapeList As SdoShapeList) As SdoCancelShapesEventArgs
        Dim addLayerList As List(Of SdoLayer) = Nothing

        Dim addShapeList = page.Shapes.AddShapesCopy(sourceShapeList, Nothing, addLayerList)

        For Each baseShape In addShapeList
            ' Only top-level shapes (ParentShapeKey -1) are offset; child shapes are not moved
            ' individually here.
            If baseShape.ParentShapeKey = -1 Then
                baseShape.MoveOffset(baseOffset.X, baseOffset.Y)
                baseShape.Refresh()
            End If
        Next

        pasteLayerList.AddRange(addLayerList)
        pasteShapeList.AddRange(addShapeList)

        Dim cancelEventArgs = New SdoCancelShapesEventArgs(ShapeEventActionTypes.Add, undoBuffer, pasteLayerList, pasteShapeList, argument)
        ' The handler is called directly, so grid snapping happens before the cancel check and
        ' before the caller sees the shapes.
        _sdoActivePage_ShapeAdding(page, cancelEventArgs)

        ' The lists still hold the removed layers and shapes after a cancel, because nothing
        ' clears them.
        If cancelEventArgs.Cancel Then
            'pasteLayerList
            For Each layer In pasteLayerList
                page.Layers.Remove(layer.Key)
            Next
            'pasteShapeList
            For Each shape In pasteShapeList
                page.Shapes.Remove(shape.Key, True)
            Next
            cancelEventArgs = Nothing
        End If
        Return cancelEventArgs
    End Function

    ''' <summary>
    ''' Snaps a pasted block to the centre of a 200-unit grid cell. The first image tagged as a
    ''' bridge, multi or disabled controller/timer sets the offset, and every shape shifts by it, so
    ''' relative positions are kept. Example: pin (437, 120) maps to cell centres 2*200+100=500 and
    ''' 0*200+100=100, giving an offset of (-63, 20) and a new pin of (500, 100).
    ''' </summary>
    Private Sub _sdoActivePage_ShapeAdding(ByVal sender As Object, ByVal e As SdoCancelShapesEventArgs)
        If e.ActionType = ShapeEventActionTypes.Add Then
            Dim fg As Boolean = False
            Dim cc As New SdoPoint
            Dim tp As ObjectTypeKeys
            For Each s In e.ShapeList
                Select Case s.ShapeType
                    Case SdoShapeTypes.イメージ
                        tp = GetObjectType(s.Tag)
                        Select Case tp
                            Case ObjectTypeKeys.ブリッジコントローラ, ObjectTypeKeys.コントローラ_使用禁止, ObjectTypeKeys.スケジュールタイマー_使用禁止, ObjectTypeKeys.マルチコントローラ
                                cc = New SdoPoint(
                                    s.Pin.X - ((Math.Round(s.Pin.X) \ 200) * 200 + 100),
                                    s.Pin.Y - ((Math.Round(s.Pin.Y) \ 200) * 200 + 100))
                                fg = True
                                ' Only the first matching image decides the offset.
                                Exit For
                            Case Else
                        End Select
                    Case Else
                End Select
            Next
            For Each s As SdoShape In e.ShapeList
                ' With no matching image, fg stays False and nothing moves.
                If fg Then
                    s.Pin = New SdoPoint(s.Pin.X - cc.X, s.Pin.Y - cc.Y)
                    s.Refresh()
                End If
            Next
        End If

    End Sub

    Private Sub clearComments()
        ' Comments are copied first so that removal does not modify the collection being
        ' enumerated.
        Dim l = New List(Of Comment)
        l.Clear()
        For Each comment In _tubingSystem.Comments
            l.Add(comment)
        Next
        For Each comment In l
            _tubingSystem.SdoPage.Shapes.Remove(comment.Shape, True)
            ' Both the page shape and the Comments entry are removed so the two stay in step.
            _tubingSystem.Comments.Remove(comment)
        Next
    End Sub

    Private Function getSdoPointY(ByVal fixedKey As Integer) As Double
        Dim controllerTypeDrag = CentralControllerImage.CheckControllerType(fixedKey)
        Return getSdoPointY(controllerTypeDrag)
    End Function

    ''' <summary>
    ''' Returns the default Y for a controller type. Schedule timers and controllers sit at the
    ''' fixed 700; every other type is measured from the last cell centre,
    ''' CanvasBlockCount_Y*200-100. Example with 10 blocks: PC 1900, hub 1700, touch screen/old
    ''' BACnet 1500, BACnet/others 1300, manager/interfaces 1100.
    ''' </summary>
    Private Function getSdoPointY(ByVal controllerTypeDrag As CONTROLLER_TYPE_ENUM) As Double
        Dim result As Double = 0

        Dim baseY As Double = 600
        Select Case controllerTypeDrag
            Case CONTROLLER_TYPE_ENUM.ScheduleTimer
                result = baseY + 0 + 100
            Case CONTROLLER_TYPE_ENUM.Controller
                result = baseY + 0 + 100
            Case CONTROLLER_TYPE_ENUM.Manager
                result = _tubingSystem.CanvasBlockCount_Y * 200 - 100 - 800
            Case CONTROLLER_TYPE_ENUM.TouchScreen
                result = _tubingSystem.CanvasBlockCount_Y * 200 - 100 - 400
            Case CONTROLLER_TYPE_ENUM.OldBACNet
                result = _tubingSystem.CanvasBlockCount_Y * 200 - 100 - 400
            Case CONTROLLER_TYPE_ENUM.Interfaces
                result = _tubingSystem.CanvasBlockCount_Y * 200 - 100 - 800
            Case CONTROLLER_TYPE_ENUM.HubSwitch
                result = _tubingSystem.CanvasBlockCount_Y * 200 - 100 - 200
            Case CONTROLLER_TYPE_ENUM.Pc
                result = _tubingSystem.CanvasBlockCount_Y * 200 - 100 - 0
            Case CONTROLLER_TYPE_ENUM.BACNet
                result = _tubingSystem.CanvasBlockCount_Y * 200 - 100 - 600
            Case Else
                result = _tubingSystem.CanvasBlockCount_Y * 200 - 100 - 600
        End Select

        Return result
    End Function

    ''' <summary>
    ''' True as soon as any item in the group is a manager, interface, relay interface, touch
    ''' screen, old BACnet, hub or PC; an empty group gives False.
    ''' </summary>
    Private Function checkExistsManagerUp(ByVal groupKey As Integer) As Boolean
        For Each item As CentralControllerImage In Me
            If item.GroupKey = groupKey Then
                If item.IsManager OrElse item.IsInterface OrElse item.IsNetRelayInterface OrElse item.IsTouchScreen OrElse
                    item.IsOldBacNet OrElse item.IsHubSwitch OrElse item.IsPC Then
                    Return True
                End If
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' Per-item form of the same test: False only for controllers and schedule timers, True for
    ''' every other kind.
    ''' </summary>
    Private Function isCheckExistsManagerUp(ByVal item As CentralControllerImage) As Boolean
        If item.IsController OrElse item.IsScheduleTimer Then
            Return False
        End If
        Return True
    End Function

    Private Function getJoinRs485NewGroup() As Integer
        ' Gives 0 when no RS485 join setting exists, otherwise one more than the largest stored
        ' group value.
        getJoinRs485NewGroup = 0
        If _joinRs485Setting.Count > 0 Then
            getJoinRs485NewGroup = _joinRs485Setting.Max(Function(item) item.Value) + 1
        End If
    End Function

    ''' <summary>
    ''' Moves an image and, depth-first, every child still at exactly beforeY to afterY. The
    ''' children move before the parent. A child at any other Y is neither moved nor descended into,
    ''' and the comparison uses exact Double equality.
    ''' </summary>
    Private Sub moveChildDeflagManager(ByVal key As Integer, ByVal beforeY As Double, ByVal afterY As Double)
        Dim itemCci = SearchControllerKey(key)
        For Each childkey In itemCci.ChildKeys
            If SearchControllerKey(childkey).ImageShape.Pin.Y = beforeY Then
                moveChildDeflagManager(childkey, beforeY, afterY)
            End If
        Next
        itemCci.ImageShape.Pin = New SdoPoint(itemCci.ImageShape.Pin.X, afterY)
        itemCci.ImageShape.Refresh()
    End Sub

    Private Function getWireType(ByVal sdoShapeCollection As SdoShapeCollection, Optional ByVal EthernetWire As Boolean = False) As ControlWireTypeKeys
        Dim result = ControlWireTypeKeys.CentralControl_TccLink
        ' The Ethernet flag overrides the shape's own setting.
        If EthernetWire Then
            result = ControlWireTypeKeys.CentralControl_Ethernet
        Else
            If sdoShapeCollection.Count > 0 Then
                ' The first shape's Tag must be a FixedCentralController, or CType throws. An
                ' OutComLine other than 1 or 2 keeps the TccLink default.
                Dim fixedCt = CType(sdoShapeCollection.First.Tag, FixedCentralController)
                If fixedCt.OutComLine = 1 Then
                    result = ControlWireTypeKeys.CentralControl_TccLink
                ElseIf fixedCt.OutComLine = 2 Then
                    result = ControlWireTypeKeys.CentralControl_RS485
                End If
            End If
        End If

        Return result
    End Function

    Private Function getThumbnailBaseX(ByVal parentGroupPinX As Double) As Double
        ' The offsets cancel out (-300+200+100 = 0), so the result equals parentGroupPinX.
        Return parentGroupPinX - 300 + 200 + 100
    End Function

#End Region

End Class
