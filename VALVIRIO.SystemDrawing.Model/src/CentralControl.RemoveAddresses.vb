' Removes rows from the controller address tables when controllers or thumbnail groups are
' unlinked, then redraws the page. Each entry point first finds the controller that manages
' addresses with GetAdrsSettinMngr, then takes that manager's table from _controllerAddress by its
' AddressKey. Next it gathers units from the relevant thumbnail groups: indoor units, leak
' detector interfaces, ventilators and ERV kits. Rows are deleted by reference to their
' LinkedObject. RemoveFromTCCLink1Left runs three steps in a fixed order: it removes line-1 rows,
' cuts the link, and then prunes rows for units no longer wired to the manager.
Imports Belnedex.DrawingObjects

Partial Public Class CentralControl

#Region " ManageAddress "
#Region "Public Method"
    ''' <summary>
    ''' Remove manage address from target controller's subordinate device.
    ''' </summary>
    ''' <param name="targetCCImg"></param>
    ''' <remarks></remarks>
    Public Sub RemoveAdrsSubordinate(ByVal targetCCImg As CentralControllerImage)
        ' A controller with a negative AddressKey is skipped before any lookup in
        ' _controllerAddress.
        If targetCCImg.AddressKey < 0 Then Exit Sub
        Dim adrsMngrImg As CentralControllerImage = Nothing
        ' Rows live in the table of the controller returned here, which may be a different image
        ' from targetCCImg.
        adrsMngrImg = GetAdrsSettinMngr(targetCCImg)
        If adrsMngrImg Is Nothing Then Exit Sub
        ' Work proceeds only when the manager's table has at least one row. An empty table leaves
        ' nothing to remove.
        If adrsMngrImg Is Nothing OrElse _controllerAddress(adrsMngrImg.AddressKey).Any Then
            Dim controllerAddresses As ControllerAddressItems = _controllerAddress(adrsMngrImg.AddressKey)
            Dim removeUnitList As New List(Of Object)
            ' Connections are read from the target controller's own shape, so only units wired to
            ' the target are collected. RemoveDisconAdrs reads them from the manager's shape
            ' instead.
            Dim connectingLineNos As Dictionary(Of Integer, List(Of CentralControllerImages.ConnectLineNoInfo)) = _controllerImages.GetGroupKeysConnectController(targetCCImg.ImageShape)
            For Each entry As KeyValuePair(Of Integer, List(Of CentralControllerImages.ConnectLineNoInfo)) In connectingLineNos
                For Each cclnInfo In entry.Value
                    Dim targetThmImgGroup As ThumbnailImageGroup = Nothing
                    ' A group key missing from _thumbnailGroups leaves targetThmImgGroup as
                    ' Nothing, and that connection is skipped.
                    If _thumbnailGroups.Contains(cclnInfo.GroupKey) Then targetThmImgGroup = _thumbnailGroups(cclnInfo.GroupKey)
                    If targetThmImgGroup IsNot Nothing Then
                        For Each thumb In targetThmImgGroup.Items
                            Select Case GetSystemType(thumb)
                                Case SystemTypes.TubingSystem
                                    ' The tubing system is searched by Key among all systems. A
                                    ' thumbnail whose SystemKey matches none yields Nothing and
                                    ' adds no units.
                                    Dim tblSystem As TubingSystem = _
                                        (From tbl As TubingSystem In _thumbnailGroups.TubingSystem.OwnerCollection
                                         Where tbl.Key = thumb.SystemKey).FirstOrDefault
                                    If tblSystem IsNot Nothing Then
                                        ' Only IndoorUnits are examined on this path.
                                        ' GetRemoveUnits and RemoveDisconAdrs also look at
                                        ' LeakDetectorIFs.
                                        For Each idu In tblSystem.IndoorUnits
                                            ' Rows are matched by LinkedObject reference, as
                                            ' RemoveCtrlAdrsItms removes them.
                                            If (From cai As ControllerAddressItem In controllerAddresses
                                                Where cai.LinkedObject Is idu).FirstOrDefault IsNot Nothing Then
                                                ' The Contains check adds each unit once, even when
                                                ' several connection entries lead to the same group.
                                                If removeUnitList.Contains(idu) = False Then
                                                    removeUnitList.Add(idu)
                                                End If
                                            End If
                                        Next
                                    End If
                                Case SystemTypes.Ventilator
                                    ' The pair holds the owning tubing system and the ventilator.
                                    ' Only Item2 is used here, and a Nothing pair skips the
                                    ' thumbnail.
                                    Dim vntlrSysTpl As Tuple(Of TubingSystem, Ventilator) = getVentilatorInstance(thumb.SystemKey)
                                    If vntlrSysTpl IsNot Nothing Then
                                        Dim vntlr As Ventilator = vntlrSysTpl.Item2
                                        If (From cai As ControllerAddressItem In controllerAddresses
                                            Where cai.LinkedObject Is vntlr).FirstOrDefault IsNot Nothing Then
                                            If removeUnitList.Contains(vntlr) = False Then
                                                removeUnitList.Add(vntlr)
                                            End If
                                        End If
                                    End If
                                Case SystemTypes.ERVKit
                                    ' ERV kits are resolved the same way as ventilators. A unit is
                                    ' added only if a row already links to that exact instance.
                                    Dim ervkitTpl As Tuple(Of TubingSystem, ERVKit) = getERVKitInstance(thumb.SystemKey)
                                    If ervkitTpl IsNot Nothing Then
                                        Dim ervkit As ERVKit = ervkitTpl.Item2
                                        If (From cai As ControllerAddressItem In controllerAddresses
                                            Where cai.LinkedObject Is ervkit).FirstOrDefault IsNot Nothing Then
                                            If removeUnitList.Contains(ervkit) = False Then
                                                removeUnitList.Add(ervkit)
                                            End If
                                        End If
                                    End If
                            End Select
                        Next
                    End If
                Next
            Next
            ' Deletion is left to RemoveCtrlAdrsItms, which removes every row linked to each
            ' collected unit, duplicates included.
            If removeUnitList.Any Then
                RemoveCtrlAdrsItms(removeUnitList, controllerAddresses)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Remove OBDALIA and all of subordinate manage address
    ''' </summary>
    ''' <param name="activeActionShapes"></param>
    ''' <remarks></remarks>
    Public Sub RemoveFromTCCLink1Left(ByVal activeActionShapes As SdoShapeCollection)
        ' Each selected shape is mapped to a controller image by its key. Shapes that are not
        ' controllers give Nothing and are ignored.
        For Each sho As SdoShape In activeActionShapes
            Dim targetCCImg As CentralControllerImage = _controllerImages.SearchControllerImageKey(sho.Key)
            ' RemoveDisconAdrs is called after the link removal, so the connections it collects
            ' are read from the state that call leaves behind.
            If targetCCImg IsNot Nothing Then
                ' Remove line-1 manage address
                RemoveLine1AdrsItems(targetCCImg)
                ' Remove OBDALIA Link
                _controllerImages.RemoveThisTCCLinkFromSmartCompliantManagers(targetCCImg.GroupKey, _thumbnailGroups, targetCCImg)
                ' Remove disconnected manage address (SC/OBDALIA)
                RemoveDisconAdrs(targetCCImg)
            End If
        Next
        ' The page selection is cleared so that no shape from this action stays selected when the
        ' page is redrawn.
        _thumbnailGroups.TubingSystem.SdoPage.Selection.Clear()
        ' Systems are picked by their Text. Only those whose text is exactly "Ventilators" or
        ' "ERV" get their wiring decoration redrawn with False.
        Dim targetVenERVList = From tbl As TubingSystem In _thumbnailGroups.TubingSystem.OwnerCollection
                               Where tbl.Text = "Ventilators" OrElse tbl.Text = "ERV"
        For Each tblSystem In targetVenERVList
            tblSystem.DrawWiringDecoration(False)
        Next
        ' The model refresh runs first, and the page Draw follows it.
        RefreshDraw()
        ' Draw all
        _thumbnailGroups.TubingSystem.SdoPage.Draw()
    End Sub
    ''' <summary>
    ''' 選択されたサムネイルのグループについて、Smart Compliant Managerとの接続を削除する
    ''' </summary>
    Public Sub RemoveThisTCCLinkFromSmartCompliantManagers(ByVal activeActionShapes As SdoShapeCollection)
        For Each sho As SdoShape In activeActionShapes
            ' Only image shapes can map to thumbnails, so other shapes in the selection are
            ' skipped.
            If Not TypeOf sho Is SdoImageShape Then Continue For
            Dim thumb As ThumbnailImage = _thumbnailGroups.FindThumbnailImage(DirectCast(sho, SdoImageShape))
            ' A shape with no thumbnail, or whose thumbnail has no group, is skipped.
            If thumb Is Nothing OrElse thumb.group Is Nothing Then Continue For
            ' No controller image is passed here, and no address rows are touched. Only the link
            ' for the thumbnail's group is cut.
            _controllerImages.RemoveThisTCCLinkFromSmartCompliantManagers(thumb.group.Key, _thumbnailGroups, Nothing)
        Next
        _thumbnailGroups.TubingSystem.SdoPage.Selection.Clear()
        RefreshDraw()
        _thumbnailGroups.TubingSystem.SdoPage.Draw()
    End Sub
    ''' <summary>
    ''' 系統が属するサムネイルグループについて、Smart Compliant Managerとの接続を削除する
    ''' </summary>
    Public Shared Sub RemoveThisTCCLinkFromSmartCompliantManagers(ByVal ts As TubingSystem)
        ' This shared overload works through _instance. It exits quietly when the instance or
        ' either of its collections has not been set.
        If _instance Is Nothing OrElse _instance._thumbnailGroups Is Nothing OrElse _instance._controllerImages Is Nothing Then Exit Sub
        ' A negative group key means the system belongs to no thumbnail group, so nothing is
        ' unlinked.
        Dim groupKey As Integer = _instance.GetThumbnailGroupKey(ts.Key)
        If groupKey < 0 Then Exit Sub
        _instance._controllerImages.RemoveThisTCCLinkFromSmartCompliantManagers(groupKey, _instance._thumbnailGroups, Nothing)
    End Sub
    ''' <summary>
    ''' Remove controller connecting line-1's System and Unit managed address.
    ''' </summary>
    ''' <param name="targetCCImg"></param>
    ''' <remarks></remarks>
    Public Sub RemoveLine1AdrsItems(ByVal targetCCImg As CentralControllerImage)
        ' The same guards as in RemoveAdrsSubordinate apply: a negative AddressKey or no manager
        ' ends the call.
        If targetCCImg.AddressKey < 0 Then Exit Sub
        Dim adrsMngrImg As CentralControllerImage = Nothing
        adrsMngrImg = GetAdrsSettinMngr(targetCCImg)
        If adrsMngrImg Is Nothing Then Exit Sub
        ' When another controller manages the addresses, RemoveLine2AdrsItems removes rows for the
        ' target's line-2 groups first. Line-1 rows of the target's own group are removed after
        ' that.
        If Not adrsMngrImg.Equals(targetCCImg) Then
            RemoveLine2AdrsItems(targetCCImg)
        End If
        If adrsMngrImg Is Nothing OrElse _controllerAddress(adrsMngrImg.AddressKey).Any Then
            Dim controllerAddresses As ControllerAddressItems = _controllerAddress(adrsMngrImg.AddressKey)
            Dim groupKey As Integer = targetCCImg.GroupKey
            ' The target's own GroupKey is used directly as the key into _thumbnailGroups.
            Dim tcGroupDisplay As ThumbnailImageGroup = _thumbnailGroups(groupKey)
            ' GetRemoveUnits returns a List(Of Object) typed as Object, hence the CType. It holds
            ' only units that already have a row in this table.
            Dim removeUnitList As List(Of Object) = CType(GetRemoveUnits(tcGroupDisplay, controllerAddresses), List(Of Object))
            If removeUnitList.Any Then
                RemoveCtrlAdrsItms(removeUnitList, controllerAddresses)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Remove line-2 address disconnected controller's subordinate managed address.
    ''' </summary>
    ''' <param name="targetCCImg"></param>
    ''' <remarks></remarks>
    Public Sub RemoveDisconAdrs(ByVal targetCCImg As CentralControllerImage)
        ' The guards match those of the other removal methods: a negative AddressKey, no manager,
        ' or an empty table ends the call.
        If targetCCImg.AddressKey < 0 Then Exit Sub
        Dim adrsMngrImg As CentralControllerImage = Nothing
        adrsMngrImg = GetAdrsSettinMngr(targetCCImg)
        If adrsMngrImg Is Nothing Then Exit Sub
        If adrsMngrImg Is Nothing OrElse _controllerAddress(adrsMngrImg.AddressKey).Any Then
            Dim controllerAddresses As ControllerAddressItems = _controllerAddress(adrsMngrImg.AddressKey)
            Dim targetThmImgGroup As ThumbnailImageGroup = Nothing
            ' Connections come from the manager's shape, so the list covers every unit still
            ' reachable from the manager through any of its lines.
            Dim connectingLineNos As Dictionary(Of Integer, List(Of CentralControllerImages.ConnectLineNoInfo)) = _controllerImages.GetGroupKeysConnectController(adrsMngrImg.ImageShape)
            Dim removeUnitList As New List(Of Object)
            ' This first pass builds a keep-list. Every unit of every connected group is gathered,
            ' whether or not it has a row.
            For Each entry As KeyValuePair(Of Integer, List(Of CentralControllerImages.ConnectLineNoInfo)) In connectingLineNos
                For Each cclnInfo In entry.Value
                    ' Each connection's group key is used directly as the key into
                    ' _thumbnailGroups.
                    targetThmImgGroup = _thumbnailGroups(cclnInfo.GroupKey)
                    For Each thumb In targetThmImgGroup.Items
                        Select Case GetSystemType(thumb)
                            Case SystemTypes.TubingSystem
                                Dim tblSystem As TubingSystem = _
                                    (From tbl As TubingSystem In _thumbnailGroups.TubingSystem.OwnerCollection
                                     Where tbl.Key = thumb.SystemKey).FirstOrDefault
                                If tblSystem IsNot Nothing Then
                                    ' IndoorUnits
                                    For Each idu In tblSystem.IndoorUnits
                                        If removeUnitList.Contains(idu) = False Then
                                            removeUnitList.Add(idu)
                                        End If
                                    Next
                                    ' Leak detector interfaces are kept as well, so their rows
                                    ' stay as long as their tubing system is still connected.
                                    For Each ledecDevice In tblSystem.LeakDetectorIFs
                                        If removeUnitList.Contains(ledecDevice) = False Then
                                            removeUnitList.Add(ledecDevice)
                                        End If
                                    Next
                                End If
                            ' Ventilators and ERV kits are kept whenever their instance can be
                            ' resolved from the thumbnail's SystemKey.
                            Case SystemTypes.Ventilator
                                Dim vntlrSysTpl As Tuple(Of TubingSystem, Ventilator) = getVentilatorInstance(thumb.SystemKey)
                                If vntlrSysTpl IsNot Nothing Then
                                    Dim vntlr As Ventilator = vntlrSysTpl.Item2
                                    If removeUnitList.Contains(vntlr) = False Then
                                        removeUnitList.Add(vntlr)
                                    End If
                                End If
                            Case SystemTypes.ERVKit
                                Dim ervkitTpl As Tuple(Of TubingSystem, ERVKit) = getERVKitInstance(thumb.SystemKey)
                                If ervkitTpl IsNot Nothing Then
                                    Dim ervkit As ERVKit = ervkitTpl.Item2
                                    If removeUnitList.Contains(ervkit) = False Then
                                        removeUnitList.Add(ervkit)
                                    End If
                                End If
                        End Select
                    Next
                Next
            Next
            ' The second pass inverts the keep-list: a row's unit is marked for removal when it is
            ' not among the connected units. For example, rows for A, B and C with only A and C
            ' reachable give removeList = {B}.
            Dim removeList As New List(Of Object)
            ' Rows without a LinkedObject are never marked, so they stay in the table.
            For Each address As ControllerAddressItem In controllerAddresses.Where(Function(row) row.LinkedObject IsNot Nothing)
                ' The Is test compares by reference, so a different instance that happens to be
                ' equal still counts as disconnected.
                If removeUnitList.Any(Function(item) item Is address.LinkedObject) = False Then
                    removeList.Add(address.LinkedObject)
                End If
            Next
            ' Remove from address table
            If removeList.Any Then
                ' Each pass removes only the first row linked to the object. removeList gains one
                ' entry per row, so two rows for unit B put B in twice, and both rows are removed.
                For Each targetSuborAddress In removeList
                    Dim targetAddrItm As ControllerAddressItem = _
                        (From cai As ControllerAddressItem In controllerAddresses
                         Where cai.LinkedObject Is targetSuborAddress).FirstOrDefault
                    If targetAddrItm IsNot Nothing Then
                        controllerAddresses.Remove(targetAddrItm)
                    End If
                Next
            End If
        End If
    End Sub
    ''' <summary>
    ''' Remove the object from controller address table.
    ''' </summary>
    ''' <param name="removeUnitList">List to be removed</param>
    ''' <param name="targetAdrsItms">Controller address table</param>
    ''' <remarks></remarks>
    Private Sub RemoveCtrlAdrsItms(ByVal removeUnitList As List(Of Object), _
                                ByVal targetAdrsItms As ControllerAddressItems)
        ' For each unit, the While loop keeps removing the first row linked to it until none is
        ' left, so duplicate rows for one unit all go. A unit listed twice finds nothing on its
        ' second pass.
        For Each targetSuborAddress In removeUnitList
            While targetAdrsItms.Any(Function(row) row.LinkedObject Is targetSuborAddress)
                Dim targetAddrItm As ControllerAddressItem = _
                            targetAdrsItms.Where(Function(IUnit As ControllerAddressItem)
                                                     Return IUnit.LinkedObject Is targetSuborAddress
                                                 End Function).FirstOrDefault
                ' The row is taken out by the reference found just above, which is the first row
                ' linked to the unit.
                targetAdrsItms.Remove(targetAddrItm)
                Dim linkUnit As Object = targetAddrItm.LinkedObject
                Dim unitTypName As String = String.Empty
                Dim unitMdlName As String = String.Empty
                Select Case True
                    Case TypeOf linkUnit Is IndoorUnit
                        Dim idu As IndoorUnit = CType(linkUnit, IndoorUnit)
                        unitTypName = idu.TubingSystem.DisplayText
                        unitMdlName = idu.Master.ModelName
                    Case TypeOf linkUnit Is LeakDetectorIF
                        Dim ledecDevice As LeakDetectorIF = CType(linkUnit, LeakDetectorIF)
                        unitTypName = ledecDevice.TubingSystem.DisplayText
                        unitMdlName = ledecDevice.Master.ModelName
                    Case TypeOf linkUnit Is Ventilator
                        Dim vent As Ventilator = CType(linkUnit, Ventilator)
                        unitMdlName = vent.Master.ModelName
                    Case TypeOf linkUnit Is ERVKit
                        Dim ervkit As ERVKit = CType(linkUnit, ERVKit)
                        unitMdlName = ervkit.Master.ModelName
                End Select
            End While
        Next
    End Sub
    ''' <summary>
    ''' Output must remove line-2 address from controller address table, by target controller thumbnail image.
    ''' </summary>
    ''' <param name="targetCCImg">Target controller image</param>
    ''' <remarks></remarks>
    Private Sub RemoveLine2AdrsItems(ByVal targetCCImg As CentralControllerImage)
        ' This method is reached from RemoveLine1AdrsItems only when the target is not its own
        ' address manager.
        If targetCCImg.AddressKey < 0 Then Exit Sub
        Dim adrsMngrImg As CentralControllerImage = Nothing
        adrsMngrImg = GetAdrsSettinMngr(targetCCImg)
        If adrsMngrImg Is Nothing Then Exit Sub
        If adrsMngrImg Is Nothing OrElse _controllerAddress(adrsMngrImg.AddressKey).Any Then
            Dim controllerAddresses As ControllerAddressItems = _controllerAddress(adrsMngrImg.AddressKey)
            ' Without a GroupKeyLineSetting the target has no line-2 group, and nothing is
            ' removed.
            If targetCCImg.GroupKeyLineSetting IsNot Nothing Then
                Dim groupKeyLineSetting As Integer = CInt(targetCCImg.GroupKeyLineSetting)
                ' Every controller image that shares the target's setting contributes that same
                ' value. For example, three controllers with setting 5 give targetGroupKeys = {5,
                ' 5, 5}.
                Dim targetGroupKeys As IEnumerable(Of Integer) = _
                    From ccImg As CentralControllerImage In ControllerImages
                    Where ccImg.GroupKeyLineSetting = groupKeyLineSetting
                    Select ccImg.GroupKeyLineSetting.Value
                Dim removeUnitList As New List(Of Object)
                For Each targetGrpKey As Integer In targetGroupKeys
                    ' The line-2 setting value itself serves as the key into _thumbnailGroups.
                    Dim tcGroupDisplay As ThumbnailImageGroup = _thumbnailGroups(targetGrpKey)
                    Dim subordinateUnits As Object = GetRemoveUnits(tcGroupDisplay, controllerAddresses)
                    If CType(subordinateUnits, List(Of Object)).Any Then
                        ' A repeated key adds the same units again. RemoveCtrlAdrsItms copes with
                        ' this, because its While loop finds no rows left on the later passes.
                        removeUnitList.AddRange(CType(subordinateUnits, List(Of Object)))
                    End If
                Next
                If removeUnitList.Any Then
                    RemoveCtrlAdrsItms(removeUnitList, controllerAddresses)
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Get the units of the thumbnail group which are registered in the controller address table.
    ''' </summary>
    ''' <param name="thmImgGroup">Thumbnail image group</param>
    ''' <param name="targetAdrsItms">Controller address table</param>
    ''' <returns>List to be removed</returns>
    ''' <remarks></remarks>
    Private Function GetRemoveUnits(ByVal thmImgGroup As ThumbnailImageGroup, _
                                    ByVal targetAdrsItms As ControllerAddressItems) As Object
        Dim removeUnitList As New List(Of Object)
        ' Each thumbnail contributes only the units that some row in targetAdrsItms links to by
        ' reference.
        For Each thumb As ThumbnailImage In thmImgGroup.Items
            Dim sysType As SystemTypes = GetSystemType(thumb)
            Select Case sysType
                Case SystemTypes.TubingSystem
                    ' Here OwnerCollection is indexed by SystemKey rather than searched by Key as
                    ' in RemoveAdrsSubordinate.
                    Dim tblSystem As TubingSystem = _thumbnailGroups.TubingSystem.OwnerCollection(CInt(thumb.SystemKey))
                    For Each idu As IndoorUnit In tblSystem.IndoorUnits
                        ' An indoor unit is included only if some row's LinkedObject is that exact
                        ' instance.
                        If targetAdrsItms.Where(Function(cai As ControllerAddressItem) cai.LinkedObject Is idu).Any Then
                            removeUnitList.Add(idu)
                        End If
                    Next
                    For Each ledecDevice As LeakDetectorIF In tblSystem.LeakDetectorIFs
                        If targetAdrsItms.Where(Function(cai As ControllerAddressItem) cai.LinkedObject Is ledecDevice).Any Then
                            removeUnitList.Add(ledecDevice)
                        End If
                    Next
                ' Ventilators and ERV kits share one path. The inner Select only resolves the
                ' instance, and the common check below tests it against the table.
                Case SystemTypes.Ventilator, SystemTypes.ERVKit
                    Dim linkUnit As Object = Nothing
                    Select Case sysType
                        Case SystemTypes.Ventilator
                            Dim vntlrSysTpl As Tuple(Of TubingSystem, Ventilator) = getVentilatorInstance(thumb.SystemKey)
                            ' Continue For skips this thumbnail when the pair or its ventilator
                            ' cannot be resolved, so no Nothing reaches the check below.
                            If vntlrSysTpl Is Nothing OrElse vntlrSysTpl.Item2 Is Nothing OrElse TypeOf (vntlrSysTpl.Item2) IsNot Ventilator Then Continue For
                            linkUnit = vntlrSysTpl.Item2
                        Case SystemTypes.ERVKit
                            Dim ervKitSysTpl As Tuple(Of TubingSystem, ERVKit) = getERVKitInstance(thumb.SystemKey)
                            If ervKitSysTpl Is Nothing OrElse ervKitSysTpl.Item2 Is Nothing OrElse TypeOf (ervKitSysTpl.Item2) IsNot ERVKit Then Continue For
                            linkUnit = ervKitSysTpl.Item2
                    End Select
                    If targetAdrsItms.Where(Function(cai As ControllerAddressItem) cai.LinkedObject Is linkUnit).Any Then
                        removeUnitList.Add(linkUnit)
                    End If
            End Select
        Next
        ' The list is returned typed as Object, and callers cast it back to List(Of Object). It is
        ' empty when no unit in the group has a row.
        Return removeUnitList
    End Function
    ''' <summary>
    ''' Only remove subordinate IUnit if current (not line-1) OBDALIA was manage centralController.
    ''' </summary>
    ''' <param name="targetCCImg">Target controller image</param>
    ''' <param name="thumb">Thumbnail image</param>
    ''' <remarks></remarks>
    Private Sub RemoveTCCLineAdrsItems(ByVal targetCCImg As CentralControllerImage, _
                                       ByVal thumb As ThumbnailImage)
        ' The usual guards apply: a negative AddressKey, no manager, or an empty table ends the
        ' call.
        If targetCCImg.AddressKey < 0 Then Exit Sub
        Dim adrsMngrImg As CentralControllerImage = Nothing
        adrsMngrImg = GetAdrsSettinMngr(targetCCImg)
        If adrsMngrImg Is Nothing Then Exit Sub
        If adrsMngrImg Is Nothing OrElse _controllerAddress(adrsMngrImg.AddressKey).Any Then
            Dim controllerAddresses As ControllerAddressItems = _controllerAddress(adrsMngrImg.AddressKey)
            ' Target thumbnail group need remove
            Dim groupKey As Integer = targetCCImg.GroupKey
            ' The target's own GroupKey selects the group whose units are to be kept.
            Dim tcGroupDisplay As ThumbnailImageGroup = _thumbnailGroups(groupKey)
            ' datalist is a keep-list holding the group's indoor units, ventilators and ERV kits.
            ' Rows for any other unit are removed below.
            Dim datalist As New List(Of Object)
            For Each thumb In tcGroupDisplay.Items
                Select Case GetSystemType(thumb)
                    Case SystemTypes.TubingSystem
                        Dim tblSystem As TubingSystem = _thumbnailGroups.TubingSystem.OwnerCollection(CInt(thumb.SystemKey))
                        ' Leak detector interfaces are not put in datalist, so rows linked to them
                        ' never match the filter below and are removed.
                        datalist.AddRange(From idu As IndoorUnit In tblSystem.IndoorUnits
                                          Select idu)
                    Case SystemTypes.Ventilator
                        Dim vntlrSysTpl As Tuple(Of TubingSystem, Ventilator) = getVentilatorInstance(thumb.SystemKey)
                        ' Continue For skips thumbnails whose ventilator cannot be resolved, so
                        ' datalist never holds Nothing.
                        If vntlrSysTpl Is Nothing OrElse vntlrSysTpl.Item2 Is Nothing OrElse TypeOf (vntlrSysTpl.Item2) IsNot Ventilator Then Continue For
                        Dim vntlr As Ventilator = CType(vntlrSysTpl.Item2, Ventilator)
                        datalist.Add(vntlr)
                    Case SystemTypes.ERVKit
                        Dim ervKitSysTpl As Tuple(Of TubingSystem, ERVKit) = getERVKitInstance(thumb.SystemKey)
                        If ervKitSysTpl Is Nothing OrElse ervKitSysTpl.Item2 Is Nothing OrElse TypeOf (ervKitSysTpl.Item2) IsNot ERVKit Then Continue For
                        Dim ervkit As ERVKit = CType(ervKitSysTpl.Item2, ERVKit)
                        datalist.Add(ervkit)
                End Select
            Next
            Dim removeUnitList As New List(Of Object)
            For Each address As ControllerAddressItem In controllerAddresses
                Dim combination As Object = address.LinkedObject
                If combination Is Nothing Then Continue For
                ' A row is kept only when datalist holds an Equals match of the same type. For
                ' example, group units A and B with rows for A, B and X give removeUnitList = {X}.
                If datalist.Where(Function(row) _
                                      (TypeOf row Is IndoorUnit AndAlso TypeOf combination Is IndoorUnit AndAlso CType(row, IndoorUnit).Equals(combination)) OrElse _
                                      (TypeOf row Is Ventilator AndAlso TypeOf combination Is Ventilator AndAlso CType(row, Ventilator).Equals(combination)) OrElse _
                                      (TypeOf row Is ERVKit AndAlso TypeOf combination Is ERVKit AndAlso CType(row, ERVKit).Equals(combination)) OrElse _
                                      (TypeOf row Is LeakDetectorIF AndAlso TypeOf combination Is LeakDetectorIF AndAlso CType(row, LeakDetectorIF).Equals(combination))).Any = False Then
                    removeUnitList.Add(combination)
                End If
            Next
            If removeUnitList.Any Then
                For Each targetSuborAddress In removeUnitList
                    ' As in RemoveCtrlAdrsItms, the loop removes one first-matching row at a time
                    ' until the unit has none left.
                    While controllerAddresses.Any(Function(row) row.LinkedObject Is targetSuborAddress)
                        Dim targetAddrItm As ControllerAddressItem = _
                                    controllerAddresses.Where(Function(address As ControllerAddressItem)
                                                                  Return address.LinkedObject Is targetSuborAddress
                                                              End Function).FirstOrDefault
                        Dim unitTypName As String = String.Empty
                        Dim unitMdlName As String = String.Empty
                        Dim unitAddress As Integer = 0
                        Select Case True
                            Case TypeOf targetSuborAddress Is IndoorUnit
                                Dim idu As IndoorUnit = CType(targetSuborAddress, IndoorUnit)
                                unitTypName = idu.TubingSystem.DisplayText
                                unitMdlName = idu.Master(False).ModelName
                            Case TypeOf targetSuborAddress Is LeakDetectorIF
                                Dim ledecDevice As LeakDetectorIF = CType(targetSuborAddress, LeakDetectorIF)
                                unitTypName = ledecDevice.TubingSystem.DisplayText
                                unitMdlName = ledecDevice.Master.ModelName
                            Case TypeOf targetSuborAddress Is Ventilator
                                Dim vent As Ventilator = CType(targetSuborAddress, Ventilator)
                                unitMdlName = vent.Master.ModelName
                            Case TypeOf targetSuborAddress Is ERVKit
                                Dim ervkit As ERVKit = CType(targetSuborAddress, ERVKit)
                                unitMdlName = ervkit.Master.ModelName
                        End Select
                        ' The row taken out is the one found above, so each pass shrinks the table
                        ' by exactly one row.
                        controllerAddresses.Remove(targetAddrItm)
                    End While
                Next
            End If
        End If
    End Sub
#End Region
#End Region

End Class
