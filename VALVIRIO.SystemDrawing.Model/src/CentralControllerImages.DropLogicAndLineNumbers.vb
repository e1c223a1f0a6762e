' Decides whether a dragged central-controller item may be dropped on a target image, paints line
' shapes with a widened white underlay where they cross other shapes, formats debug listings of
' the collection, and gathers the group keys and line numbers reachable from a selected shape.
' Every routine reads the collection itself (the images looked up by key), and several also read
' JoinRs485Setting. The line-number routines feed one another in a fixed order. GetParentManagers
' supplies the manager chain, GetNetRelayAddress supplies relay addresses, and
' AddUniqLineNoInfoList and AddConnectLineNoInfoList build the per-line lists that go into the
' returned dictionary.
Imports Belnedex.DrawingObjects
Imports System.Drawing

Partial Public Class CentralControllerImages
    Inherits SpgDocumentCountKeyCollectionBase(Of CentralControllerImages, CentralControllerImage)

#Region " Methods "

    ''' <summary>
    ''' Returns whether the item described by targetFixedItem may be placed on targetController,
    ''' branching on the dragged item's controller type; isDragOverThumbnail relaxes several checks,
    ''' and groupKey is used only for the BACnet/Other/Unknown case.
    ''' </summary>
    Private Function canDropItemLogicCheck(ByVal targetFixedItem As FixedCentralController, ByVal targetController As CentralControllerImage, ByVal isDragOverThumbnail As Boolean, ByVal groupKey As Integer) As Boolean
        Dim returnValue As Boolean
        Select Case CentralControllerImage.CheckControllerType(targetFixedItem.Key)
            Case CONTROLLER_TYPE_ENUM.ScheduleTimer
                ' A schedule timer is refused on a schedule-timer target, and on any target that
                ' is neither manager nor controller, unless the drag is over a thumbnail.
                If isDragOverThumbnail = False AndAlso targetController.IsScheduleTimer = True Then
                    ' ドロップ先に、スケジュールタイマーは作れない。
                    returnValue = False
                ElseIf isDragOverThumbnail = False AndAlso targetController.IsManager = False AndAlso targetController.IsController = False Then
                    returnValue = False
                Else
                    ' This check applies even over a thumbnail: if any existing child of the
                    ' target is drawn as a horizontal schedule timer, a second one is refused.
                    If targetController.ChildKeys.Any(Function(item) Me.Contains(item) AndAlso Me(item).IsScheduleTimerDrawHorizon = True) = True Then
                        returnValue = False
                    ElseIf isDragOverThumbnail = False AndAlso CentralControllerImage.CheckControllerType(targetController.Master.Key) = CONTROLLER_TYPE_ENUM.Manager _
                           AndAlso targetController.Master.TextID = 50206 Then
                        '  Bac-7006TM上には置けない
                        returnValue = False
                    Else
                        returnValue = True
                    End If
                End If

            ' A controller is accepted anywhere over a thumbnail, otherwise only on a controller
            ' or manager.
            Case CONTROLLER_TYPE_ENUM.Controller
                If isDragOverThumbnail = True Then
                    returnValue = True
                Else
                    If targetController.IsController = True Then
                        returnValue = True
                    ElseIf targetController.IsManager = True Then
                        returnValue = True
                    Else
                        returnValue = False
                    End If
                End If

            ' A manager is accepted anywhere over a thumbnail, otherwise only on a manager or
            ' interface.
            Case CONTROLLER_TYPE_ENUM.Manager
                If isDragOverThumbnail = True Then
                    returnValue = True
                Else
                    If targetController.IsManager = True Then
                        returnValue = True
                    ElseIf targetController.IsInterface = True Then
                        returnValue = True
                    Else
                        returnValue = False
                    End If
                End If

            ' isDragOverThumbnail is ignored here; the target type alone decides, and a net-relay
            ' interface target needs an existing touch-screen or old-BACnet child with a nonzero
            ' net relay address.
            Case CONTROLLER_TYPE_ENUM.Interfaces
                If targetController.IsManager = True OrElse targetController.IsInterface = True _
                OrElse targetController.IsNetRelayInterface = True OrElse targetController.IsTouchScreen = True _
                OrElse targetController.IsOldBacNet Then
                    If targetController.IsNetRelayInterface = True Then
                        Dim isConnect As Boolean = False

                        ' First looks at the target's own children; a relay address of 0 does not
                        ' count as a connection.
                        If targetController.ChildKeys.Any(Function(childKey) Me.Contains(childKey) AndAlso
                                                          ((Me.Item(childKey).IsTouchScreen OrElse
                                                            Me.Item(childKey).IsOldBacNet) AndAlso Item(childKey).NetRelayAddress <> 0)) = True Then
                            isConnect = True
                        End If
                        If isConnect = False Then
                            If Me.JoinRs485Setting.ContainsKey(targetController.Key) Then
                                ' If no direct child qualifies and the target has a
                                ' JoinRs485Setting entry, scans the images of every non-BACnet
                                ' entry in JoinRs485Setting; the first one with a qualifying child
                                ' accepts the drop and ends the scan.
                                For Each targetInfo As CentralControllerImage In From keyValue In Me.JoinRs485Setting.Where(Function(item) Me.Contains(item.Key) AndAlso Not Me(item.Key).IsBACNet)
                                                                                 Where Me.Contains(keyValue.Key)
                                                                                 Select Me(keyValue.Key)
                                    If targetInfo.ChildKeys.Any(Function(childKey) Contains(childKey) AndAlso
                                                                (Me.Item(childKey).IsTouchScreen OrElse
                                                                 Me.Item(childKey).IsOldBacNet) AndAlso Item(childKey).NetRelayAddress <> 0) Then
                                        isConnect = True
                                        Exit For
                                    End If
                                Next
                            End If
                        End If
                        Return isConnect
                    Else
                        Return True
                    End If
                Else
                    Return False
                End If

            Case CONTROLLER_TYPE_ENUM.NetRelayInterfaces
                ' Over a thumbnail, the drop is refused as soon as one image already uses the
                ' target's net relay address, e.g. target address 3 and any image with address 3
                ' gives a count of 1 and False; off a thumbnail it is always refused.
                If isDragOverThumbnail = True Then
                    ' サムネイルドラッグオーバー時
                    ' NetRelaySINoも同じだから一個でもあればおけない
                    Dim count = Me.Where(Function(thm) thm.NetRelayAddress = targetController.NetRelayAddress).Count
                    If count >= 1 Then
                        returnValue = False
                    Else
                        returnValue = True
                    End If
                Else
                    returnValue = False
                End If

            Case CONTROLLER_TYPE_ENUM.TouchScreen, CONTROLLER_TYPE_ENUM.OldBACNet

                ' Collects the keys of "guide" images (same net relay address as the target, not
                ' BACnet) that already own a touch-screen or old-BACnet relay, either directly or
                ' through a JoinRs485 partner.
                Dim listParentKey As New List(Of Integer)
                ' ドロップしようとしているもの(targetController)と同じネット・リレー番号を持っているものは、
                ' 設置させない仕様
                Dim guideTemp = From thm In Me
                                Where thm.NetRelayAddress = targetController.NetRelayAddress
                                Where Not thm.IsBACNet = True
                Dim relayTemp = (From thm In Me
                                 Where thm.IsTouchScreen OrElse thm.IsOldBacNet
                                 ).ToList

                '  Guideと下のRelayで
                '  Guide.ChildにRelayIDがあれば、同じネット・リレー番号ではないと判断する
                '  何かのトラブルで、Guideのネット・リレー番号が0の場合がありそれをはじくため
                Dim notJoinRs485 = From thm In guideTemp
                                   Where Not Me.JoinRs485Setting.ContainsKey(thm.Key)
                ' Guides without a JoinRs485Setting entry count when one of their own children is
                ' a touch-screen or old-BACnet image.
                For Each guideinfo As CentralControllerImage In notJoinRs485
                    For Each relayinfo As CentralControllerImage In relayTemp
                        If guideinfo.ChildKeys.Contains(relayinfo.Key) Then
                            listParentKey.Add(guideinfo.Key)
                        End If
                    Next
                Next

                ' JoinRs485で使われているもの
                Dim joinRs485Temp = From thm In guideTemp
                                    Where Me.JoinRs485Setting.ContainsKey(thm.Key)
                ' For guides that have a JoinRs485Setting entry, looks up every setting whose
                ' value is this guide's key; the guide counts when that joined image holds both
                ' the guide and a relay among its children.
                For Each guideInfo As CentralControllerImage In joinRs485Temp
                    Dim joinRs485s = From joinRs485Info In JoinRs485Setting
                                     Where joinRs485Info.Value = guideInfo.Key
                                     Select Me.Item(joinRs485Info.Key)

                    For Each joinRs485 In joinRs485s
                        If joinRs485.ChildKeys.Contains(guideInfo.Key) Then
                            For Each relayInfo As CentralControllerImage In relayTemp
                                If joinRs485.ChildKeys.Contains(relayInfo.Key) Then
                                    listParentKey.Add(guideInfo.Key)
                                End If
                            Next
                        End If
                    Next
                Next

                ' Because the second operand is listParentKey.Count >= 1 on its own, any collected
                ' guide refuses the drop, whatever the first operand gives.
                If Me.Any(Function(item) item.NetRelayAddress = targetController.NetRelayAddress) AndAlso listParentKey.Count >= 1 _
                    OrElse listParentKey.Count >= 1 Then
                    ' 使用済みのネット・リレー番号で親がいない子がいる場合はおけない
                    returnValue = False

                Else
                    ' With no guide collected, a thumbnail drop is accepted; otherwise only a
                    ' net-relay interface target accepts the item.
                    If isDragOverThumbnail = True Then
                        returnValue = True
                    Else
                        If targetController.IsNetRelayInterface = True AndAlso listParentKey.Contains(targetController.Key) = False Then
                            ' 999＋の場合で、タッチを入れようとしているのが
                            returnValue = True
                        Else
                            returnValue = False
                        End If
                    End If
                End If
            ' Hub switches and PCs are never droppable, on thumbnails or images.
            Case CONTROLLER_TYPE_ENUM.HubSwitch
                returnValue = False
            Case CONTROLLER_TYPE_ENUM.Pc
                returnValue = False

            Case CONTROLLER_TYPE_ENUM.BACNet, CONTROLLER_TYPE_ENUM.Other, CONTROLLER_TYPE_ENUM.UnknownController
                ' At most one further item per group: once two images share the given groupKey,
                ' nothing more of these types may be added to that group.
                If Me.Where(Function(item) item.GroupKey = groupKey).Count >= 2 Then
                    returnValue = False
                Else

                    ' Items with category 35003 or of unknown controller type are accepted only
                    ' over a thumbnail; the others are refused on controllers and accepted on any
                    ' other target.
                    If targetFixedItem.Category = 35003 OrElse CentralControllerImage.CheckControllerType(targetFixedItem.Key) = CONTROLLER_TYPE_ENUM.UnknownController Then
                        If isDragOverThumbnail = True Then
                            returnValue = True
                        Else
                            returnValue = False
                        End If
                    ElseIf targetController.IsController Then
                        returnValue = False
                    Else
                        returnValue = True
                    End If
                End If

        End Select
        Return returnValue
    End Function

    ''' <summary>
    ''' Paints an underlay for each segment of this shape that crosses another shape's line on the
    ''' same layer, then hands drawing to StandardDrawShape so the normal line is painted over it.
    ''' </summary>
    Public Sub CentralControlLineShape(shape As SdoShape, d As SdoShapeDrawArgs)
        Dim dev As SdoDevice = d.Device
        With shape
            ' Needs line drawing enabled and at least two work points, since a single point forms
            ' no segment.
            If .LineDraw AndAlso .WorkDatas.Count >= 2 Then

                Dim dp As SdoDrawPen = Nothing

                dp = .CreateDrawPen(d, .LineStartTipPointStyleInfo, .LineEndTipPointStyleInfo)

                ' The pen is the shape's own pen, recoloured white and made 5 units wider, so the
                ' later normal stroke leaves a white band on both sides.
                dp.Pen.Color = Color.White
                dp.Pen.Width += 5

                Dim layerShapes As New List(Of SdoShape)
                ' Keeps only layer shapes whose bounding region touches this shape's region, so
                ' the segment-by-segment test runs on fewer candidates.
                For Each s As SdoShape In CType(shape.OwnerCollection.GetLayerShapeList(shape.LayerKey), List(Of SdoShape))
                    If s.RectRegion.IsContact(shape.RectRegion) Then
                        layerShapes.Add(s)
                    End If
                Next

                For Each targetLine As SdoLine In .WorkDatas.ToLineList(.Closed)

                    Dim breakFlag As Boolean = False
                    Dim targetShape As SdoShape
                    For Each targetShape In layerShapes

                        For Each layerLine In targetShape.WorkDatas.ToLineList(targetShape.Closed)
                            Dim cp As New SdoPoint
                            If SdoTools.GetLineIntersectPoint(targetLine.P1, targetLine.P2, layerLine.P1, layerLine.P2, cp) Then
                                ' Crossings that fall exactly on an endpoint of either segment are
                                ' ignored, so lines that merely meet at a corner or joint get no
                                ' underlay; only an interior crossing sets breakFlag.
                                If targetLine.P1.Identical(cp) = False AndAlso targetLine.P2.Identical(cp) = False _
                                   AndAlso layerLine.P1.Identical(cp) = False AndAlso layerLine.P2.Identical(cp) = False Then
                                    breakFlag = True
                                    Exit For
                                End If

                            End If
                        Next
                        ' One interior crossing is enough for a segment, so the search over the
                        ' remaining layer shapes stops.
                        If breakFlag = True Then
                            Exit For
                        End If
                    Next

                    If breakFlag = False Then
                    Else
                        ' Only crossing segments are painted, each as its own two-point line,
                        ' leaving non-crossing segments to the standard draw alone.
                        Dim targetPc = New SdoPointCollection
                        targetPc.Add(targetLine.P1)
                        targetPc.Add(targetLine.P2)
                        dev.DrawLines(dp.Pen, targetPc)
                    End If

                Next
                ' The pen is released here, inside the branch that created it.
                dp.Dispose()
            End If
        End With

        ' Runs after the underlay so the shape's ordinary rendering sits on top of the white
        ' bands.
        shape.StandardDrawShape(shape, d)

    End Sub

    ''' <summary>
    ''' Builds a sorted text listing of every image: the key is group key, "+", the padded
    ''' line-setting group (or "NNN") and the padded image key, e.g. group 5, line setting 12, key 7
    ''' gives "5+012 007".
    ''' </summary>
    Private Function debugGetParentChildList() As SortedDictionary(Of String, String)
        Dim childList As New SortedDictionary(Of String, String)
        Dim keyString As String = String.Empty
        Dim groupString As String = String.Empty
        Dim parentString As String = String.Empty
        Dim childString As String = String.Empty
        Dim dataString As String = String.Empty

        Dim lineNo As Integer?
        For Each item As CentralControllerImage In Me
            groupString = "NNN"
            ' Images without GroupKeyLineSetting keep "NNN" so they sort apart from numbered
            ' lines.
            lineNo = item.GroupKeyLineSetting
            If lineNo.HasValue Then
                lineNo = item.GroupKeyLineSetting
                If lineNo.HasValue Then
                    lineNo = item.GroupKeyLineSetting.Value
                    groupString = lineNo.ToString.PadLeft(3, CChar("0"))
                End If
            End If


            parentString = String.Empty
            parentString += "P:"
            For Each pKey In item.ParentKeys
                parentString += pKey.ToString().PadLeft(3, CChar("0")) & " "
            Next

            childString = String.Empty
            childString += "C:"
            For Each cKey In item.ChildKeys
                childString += cKey.ToString.PadLeft(3, CChar("0")) & " "
            Next

            dataString = String.Empty
            dataString += ":" & item.ImageShape.Pin.X.ToString
            dataString += "," & item.ImageShape.Pin.Y.ToString
            ' Parent and child key lists are padded to fixed widths so the type name and pin
            ' coordinates line up in columns.
            keyString = parentString.PadRight(8) & childString.PadRight(20) & debugGetTypeString(item) & dataString
            ' SortedDictionary.Add throws on a key that is already present, so each
            ' group/line/image key combination must be unique.
            childList.Add(item.GroupKey.ToString & "+" & groupString & " " & item.Key.ToString.PadLeft(3, CChar("0")), keyString)

        Next

        Return childList
    End Function

    ''' <summary>
    ''' Select Case True takes the first flag that is set, so an image with several flags set is
    ''' reported by the earliest one in this order; the result is padded to 20 characters for column
    ''' output.
    ''' </summary>
    Public Function debugGetTypeString(item As CentralControllerImage) As String
        Dim returnString As String = String.Empty
        Dim trueValue As Boolean = True

        Select Case trueValue
            Case item.IsScheduleTimer
                returnString = "ScheduleTimer"
            Case item.IsController
                returnString = "Controller"
            Case item.IsManager
                returnString = "Manager"
            Case item.IsInterface
                returnString = "Interface"
            Case item.IsNetRelayInterface
                returnString = "NetRelayInterface"
            Case item.IsTouchScreen
                returnString = "TouchScreen"
            Case item.IsOldBacNet
                returnString = "OldBACNet"
            Case item.IsBACNet
                returnString = "BACNet"
            Case item.IsHubSwitch
                returnString = "HubSwitch"
            Case item.IsPC
                returnString = "PC"
            Case Else
                returnString = "???"
        End Select

        Return returnString.PadRight(20)

    End Function

#End Region

#Region " Methods2 "

    ''' <summary>
    ''' Picks the connection search by the selected shape's image: managers use the manager
    ''' hierarchy, images whose master has RelayIFmax above 0 use the touch/server search, and all
    ''' others use the general search; each returns line number mapped to group entries.
    ''' </summary>
    Public Function GetGroupKeysConnectController(shape As SdoShape) As Dictionary(Of Integer, List(Of ConnectLineNoInfo))
        ' 創る順番
        ' ①Manager選択時:getGroupKeysConnectControllerFromManager
        ' ②Touch・OB:getGroupKeysConnectControllerFromTouchOrServer
        ' ③Controller・Manager以外選択時:getGroupKeysConnectControllerFromOther

        Dim ccImg As CentralControllerImage = Me.SearchControllerImageKey(shape.Key)

        ' ManagerならCentralCountrolの階層ロジックより
        If ccImg.IsManager Then
            ' Managerからであれば、どこでも選択することができる
            Return getGroupKeysConnectControllerFromManager(ccImg)

            ' ManagerじゃなくTouchまたはニアブロガーならニアブロガーのコンフィグより
            ' ただし、Bac-7001TMはニアブロガーだが直接つなぐことは可能である

        ElseIf ccImg.Master.RelayIFmax > 0 Then
            ' 拡張ロジック
            ' Touch・OBからであれば、選択可能なものは同じzoneKeyを持つもの、Controllerのみ
            Return getGroupKeysConnectControllerFromTouchOrServer(ccImg)

        Else
            ' Controller以下で選択した場合はzoneKeyを持つものすべて可能
            Return getGroupKeysConnectControllerFromOther(ccImg)

        End If
    End Function


#End Region

#Region " Methods3 "
    ''' <summary>
    ''' Appends an entry only when no entry with the same group key and line number exists, so the
    ''' relay address of the first entry for a pair is the one kept.
    ''' </summary>
    Private Sub AddUniqLineNoInfoList(ByRef lineNoInfoList As List(Of ConnectLineNoInfo), ByVal groupKey As Integer, ByVal lineNo As Integer, ByVal relayAddress As Integer)
        Dim lineNoInfo As New ConnectLineNoInfo
        lineNoInfo.GroupKey = groupKey
        lineNoInfo.LineNo = lineNo
        If lineNoInfoList.Where(Function(item) item.GroupKey = groupKey _
                                AndAlso item.LineNo = lineNoInfo.LineNo).Any Then

            Return
        End If

        Dim newConnectLineNoInfo As New ConnectLineNoInfo
        newConnectLineNoInfo.GroupKey = lineNoInfo.GroupKey
        newConnectLineNoInfo.LineNo = lineNoInfo.LineNo
        newConnectLineNoInfo.RelayAddress = relayAddress
        lineNoInfoList.Add(newConnectLineNoInfo)
    End Sub

    ''' <summary>
    ''' When the line number is new, the passed list itself is stored, not a copy; when it exists,
    ''' the entries are appended to the stored list without removing duplicates.
    ''' </summary>
    Private Sub AddConnectLineNoInfoList(ByRef lineNoInfoDic As Dictionary(Of Integer, List(Of ConnectLineNoInfo)), ByVal lineNo As Integer, ByVal retrievedList As List(Of ConnectLineNoInfo))
        ' 情報の追加
        If lineNoInfoDic.ContainsKey(lineNo) Then
            lineNoInfoDic.Item(lineNo).AddRange(retrievedList)

        Else
            lineNoInfoDic.Add(lineNo, retrievedList)

        End If

    End Sub


    ''' <summary>
    ''' Returns 0 when there is no "Central Controls" tubing system, when no thumbnail group has the
    ''' key, or when GetTopRelayOwnline yields nothing; otherwise the net relay address of that top
    ''' relay image.
    ''' </summary>
    Private Function GetNetRelayAddress(ByVal thmGroupKey As Integer) As Integer
        GetNetRelayAddress = 0
        Dim centralTubingSystem As TubingSystem = _tubingSystem.Document.TubingSystems.ItemOfText("Central Controls")
        If centralTubingSystem Is Nothing Then
            Return GetNetRelayAddress
        End If

        Dim centralControlInstance As CentralControl = CentralControl.GetInstance(centralTubingSystem)

        Dim thumbnailGroup As ThumbnailImageGroup = CentralControl.GetThumbnailGroups(
            ).Where(Function(item) item.Key = thmGroupKey).FirstOrDefault
        If thumbnailGroup Is Nothing Then
            Return GetNetRelayAddress
        End If
        Dim controlImage As CentralControllerImage = centralControlInstance.GetTopRelayOwnline(thumbnailGroup)
        If controlImage IsNot Nothing Then
            GetNetRelayAddress = controlImage.NetRelayAddress
        End If

    End Function

    ' Create用関数
    ' 全てのマネージャーのうち一番下階層のマネージャーにつなぐ線のもの
    Public Function GetParentManagers(baseController As CentralControllerImage) As List(Of CentralControllerImage)
        ' Walks parent keys recursively, adding each manager parent followed by its own manager
        ' ancestors; non-manager parents end that branch, and parents with a larger Pin.Y are
        ' visited first. A manager reached through two paths is added twice.
        GetParentManagers = New List(Of CentralControllerImage)

        For Each parentItem As CentralControllerImage In (From parentKey In baseController.ParentKeys
                                                          Select Me(parentKey)).OrderByDescending(Function(ParentImage) ParentImage.ImageShape.Pin.Y)
            If parentItem.IsManager Then
                GetParentManagers.Add(parentItem)
                GetParentManagers.AddRange(Me.GetParentManagers(parentItem))
            End If
        Next

    End Function

    Private Function getGroupKeysConnectControllerFromManager(ByVal baseCCImg As CentralControllerImage) As Dictionary(Of Integer, List(Of ConnectLineNoInfo))
        Dim lineNoInfoDic As New Dictionary(Of Integer, List(Of ConnectLineNoInfo))
        ' The manager chain is computed once and reused for both lines.
        Dim parentManagers As List(Of CentralControllerImage) = Me.GetParentManagers(baseCCImg)

        ' 1ライン目
        Dim baseGroupKey As Integer = baseCCImg.GroupKey
        Dim firstLineList As New List(Of ConnectLineNoInfo)
        Dim baseRelayAddress As Integer = GetNetRelayAddress(baseGroupKey)
        AddUniqLineNoInfoList(firstLineList, baseGroupKey, 1, baseRelayAddress)
        ' Ancestor managers in other groups are added in ascending group order; Distinct drops
        ' repeated images from the recursive walk.
        Dim firstLineManagers = parentManagers.Where(Function(ccImg) ccImg.GroupKey <> baseGroupKey).OrderBy(Function(ccImg) ccImg.GroupKey).Distinct
        For Each managerImage As CentralControllerImage In firstLineManagers
            Dim managerGroupKey As Integer = managerImage.GroupKey
            Dim relayAddress As Integer = GetNetRelayAddress(managerGroupKey)
            AddUniqLineNoInfoList(firstLineList, managerGroupKey, 1, relayAddress)
            ' An ancestor's line-setting group is stored in the line-1 list but tagged with line
            ' number 2 and the ancestor's relay address.
            If managerImage.GroupKeyLineSetting.HasValue Then
                AddUniqLineNoInfoList(firstLineList, managerImage.GroupKeyLineSetting.Value, 2, relayAddress)
            End If
        Next
        AddConnectLineNoInfoList(lineNoInfoDic, 1, firstLineList)

        If Not baseCCImg.GroupKeyLineSetting.HasValue Then
            Return lineNoInfoDic
        End If

        ' 2ライン目
        Dim lineGroupKey As Integer = baseCCImg.GroupKeyLineSetting.Value
        Dim secondLineList As New List(Of ConnectLineNoInfo)
        ' All line-2 entries share the relay address of the selected manager's group, not the
        ' address of each manager's own group.
        Dim lineRelayAddress As Integer = GetNetRelayAddress(baseCCImg.GroupKey)
        AddUniqLineNoInfoList(secondLineList, lineGroupKey, 2, lineRelayAddress)
        Dim lineManagers = parentManagers.Where(Function(ccImg) ccImg.GroupKeyLineSetting.HasValue AndAlso ccImg.GroupKeyLineSetting.Value = lineGroupKey).OrderBy(Function(ccImg) ccImg.GroupKey).Distinct
        For Each managerImage As CentralControllerImage In lineManagers
            AddUniqLineNoInfoList(secondLineList, managerImage.GroupKey, 2, lineRelayAddress)
            AddUniqLineNoInfoList(secondLineList, managerImage.GroupKeyLineSetting.Value, 2, lineRelayAddress)
        Next

        For Each lineNoInfo As ConnectLineNoInfo In secondLineList
            If Not lineNoInfoDic(1).Where(Function(item) item.GroupKey = lineNoInfo.GroupKey).Any Then
                AddConnectLineNoInfoList(lineNoInfoDic, 2, secondLineList)
                Exit For
            End If
        Next

        Return lineNoInfoDic
    End Function


#End Region

End Class
