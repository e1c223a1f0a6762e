' Checks central-control addresses for duplicates and handles the central control drawing's
' context menu, double-click address dialogs and RS-485 joining. GetTCCLineAddress finds the
' "Central Controls" tubing system and picks two controllers from the target system's thumbnail
' group. CollectTCCLinesAddress then turns each unit reached from those controllers into a
' non-group AddressCheck entry. DuplicateCheck2 seeds a seen-list with every non-group address and
' walks group members in a fixed order, and IsDuplicateAddress both tests and records each
' address, so the first repeat ends the scan. Controller lookups such as GetAdrsSettinMngr and
' GetNetRelayTouchScreen search the shared ControllerImages by group key, child keys and RS-485
' join settings, and the menu and double-click handlers do nothing until thumbnail groups and
' controller images exist.
Imports Belnedex.CadDrawing
Imports Belnedex.DrawingObjects

Partial Public Class CentralControl

    ''' <summary>
    ''' Duplicate Address Check for Tubing System
    ''' </summary>
    ''' <param name="targetSystem">Selected System</param>
    ''' <returns>KeyValuePair(Of string, Object).Key = Error Code, Value = compnent object</returns>
    ''' <remarks>CHeck for duplicate address in the system</remarks>
    Public Shared Function DuplicateCheck2(ByVal targetSystem As TubingSystem,
                                           srcAdrsList As List(Of AddressCheck),
                                           Optional systemTabTextList As List(Of String) = Nothing) As KeyValuePair(Of String, Object)

        ' DuplAdrsList is the seen-list that IsDuplicateAddress grows, so anything placed in it
        ' before the loop already counts as taken.
        Dim DuplAdrsList As New List(Of String)
        Dim GroupAdrsList As New List(Of String)

        DuplAdrsList.Clear()
        GroupAdrsList.Clear()

        '2019.07.05 Add Start For Bug #3837 -----------------------------------------------------
        '1st Step .GroupedObjectの無いアドレスリストの作成
        GroupAdrsList = (From check In srcAdrsList
                         Where Not check.IsGroupMember
                         Select check.Address).ToList
        ' Non-group addresses are copied in as they are, with no duplicate test among themselves;
        ' only the group members in the loop below are tested.
        If GroupAdrsList IsNot Nothing AndAlso GroupAdrsList.Count > 0 Then
            DuplAdrsList.AddRange(GroupAdrsList)
        End If
        '2019.07.05 Add End ---------------------------------------------------------------------

        '2nd Step .その他のデータリストの作成
        Dim addrsSelect = From check In srcAdrsList
                          Where check.IsGroupMember
                          Select AddressCheck = check, UnitObject = check.UnitObject,
                              AddressItem = If(TypeOf check.UnitObject Is IndoorUnit, CType(check.UnitObject, IndoorUnit).Address,
                                            If(TypeOf check.UnitObject Is LeakDetectorIF, CType(check.UnitObject, LeakDetectorIF).Address,
                                               If(TypeOf check.UnitObject Is Ventilator, CType(check.UnitObject, Ventilator).Address,
                                                  If(TypeOf check.UnitObject Is ERVKit, CType(check.UnitObject, ERVKit).Address, Nothing))))
        ' AddressItem is the unit's own address object, chosen by unit type, and is used only for
        ' sorting and the GroupAddress test; the value actually compared is the AddressCheck's
        ' Address.
        Dim addrsList = From addrs In addrsSelect
                        Select addrs

        ' The sort decides which unit is reported, because the first occurrence of an address is
        ' recorded and the later one is returned. With a tab list, systems sort by tab position
        ' first, and names not in the list get the list's count as index, so they sort after all
        ' listed ones.
        If systemTabTextList IsNot Nothing Then
            'Bug #3410 applied
            Dim addrsOrderbyList = From Adrs In addrsList
                                   Order By GetSystemTabIndex(systemTabTextList, Adrs.AddressItem.TubingSystemName),
                                       Adrs.AddressItem.TubingSystemName, Adrs.AddressItem.GetGroupName,
                                       Adrs.AddressItem.Order
            addrsList = addrsOrderbyList
        Else
            'End Bug #3410 applied

            Dim addrsOrderbyList = From Adrs In addrsList
                                   Order By Adrs.AddressItem.TubingSystemName, Adrs.AddressItem.GetGroupName,
                                       Adrs.AddressItem.Order
            addrsList = addrsOrderbyList

        End If

        'End Bug #3410 applied
        '2021.05.10 Mod Start PRG-385 ------------------------------------------------------------------------------------------------------------------
        '       Only check one side of each two-sided address.
        For Each adrs In addrsList
            '2017.08.14 Add Start For Bug #2914  ----------------------------------------------------------------------------------------------------
            If adrs.AddressItem.GroupAddress = "2" Then
                Continue For
            End If
            '2017.08.14 Add End ---------------------------------------------------------------------------------------------------------------------

            Dim address1 = adrs.AddressCheck.Address
            ' Example: the non-group list holds "A", so the first group member with "A" returns
            ' "D0004M0005" with its unit at once; if two group members share "B", the first
            ' records "B" and the second is returned.
            If IsDuplicateAddress(DuplAdrsList, address1) Then
                '#1382の対応
                Return New KeyValuePair(Of String, Object)("D0004M0005", adrs.UnitObject)

            End If
        Next
        '2021.05.10 Mod End   PRG-385 ------------------------------------------------------------------------------------------------------------------

        Return New KeyValuePair(Of String, Object)(String.Empty, Nothing)

    End Function
    ''' <summary>
    ''' Returns Nothing for a null system and an empty list when the document has no tubing system
    ''' titled "Central Controls". Otherwise it returns non-group address entries for the units
    ''' reached from two controllers of the target system's thumbnail group.
    ''' </summary>
    Public Shared Function GetTCCLineAddress(ByVal targetSystem As TubingSystem) As List(Of AddressCheck)
        If targetSystem Is Nothing Then
            Return Nothing
        End If
        Dim addrsChkList As New List(Of AddressCheck)
        Dim TCCLineSystem = targetSystem.Document.TubingSystems.ItemOfText("Central Controls")
        If TCCLineSystem Is Nothing Then
            Return addrsChkList
        End If
        With TCCLineSystem
            Dim groupKey As Integer
            Dim instanceCC = CentralControl.GetInstance(TCCLineSystem)
            ' The group key links the target system's thumbnail to the controllers placed for its
            ' group.
            groupKey = instanceCC.GetThumbnailGroupKey(targetSystem.Key)
            Dim targetController As CentralControllerImage
            targetController = instanceCC.GetCntrAdrsSetting(groupKey)
            ' First pass uses the controller that GetCntrAdrsSetting returns for the group.
            instanceCC.CollectTCCLinesAddress(instanceCC, targetController, addrsChkList)

            ' Second pass uses the first TCC-Line controller of the same group; units already
            ' gathered in the first pass are skipped by the key checks in CollectTCCLinesAddress,
            ' so each unit appears once.
            targetController = instanceCC.ControllerImages.Where(Function(ccImg)
                                                                     Return ccImg.GroupKey = groupKey AndAlso
                                                                     ccImg.IsTccLine
                                                                 End Function).FirstOrDefault()
            If targetController IsNot Nothing Then
                instanceCC.CollectTCCLinesAddress(instanceCC, targetController, addrsChkList)

            End If
        End With

        Return addrsChkList
    End Function
    ''' <summary>
    ''' Appends one entry, with IsGroupMember False, for each outdoor unit, indoor unit, leak
    ''' detector, ventilator or ERV kit that GetTCCLineObjectList returns. Units whose key already
    ''' has a non-group entry of the same type are skipped, as are units with an empty address, and
    ''' other object types are ignored. The list is changed in place, and the work is done through
    ''' instanceCC rather than Me.
    ''' </summary>
    Public Sub CollectTCCLinesAddress(instanceCC As CentralControl, targetController As CentralControllerImage, ByRef adrsChkList As List(Of AddressCheck))
        Dim keyObject As List(Of KeyValuePair(Of Integer, Object)) = Nothing


        keyObject = instanceCC.GetTCCLineObjectList(targetController)

        ' A Nothing object list adds nothing.
        If keyObject IsNot Nothing Then
            For Each kvValue In keyObject
                Dim UnitObject As Object
                UnitObject = kvValue.Value
                Select Case True
                    Case TypeOf UnitObject Is OutdoorUnit
                        ' The key guard keeps the same outdoor unit from being added twice across
                        ' calls; outdoor entries carry the bare system address.
                        Dim outdoor = CType(UnitObject, OutdoorUnit)
                        'Bug #3847 Change Start
                        If adrsChkList.Where(Function(a) Not a.IsGroupMember AndAlso TypeOf a.UnitObject Is OutdoorUnit AndAlso
                                                 CType(a.UnitObject, OutdoorUnit).Key = outdoor.Key).Count > 0 Then
                            '#3555Fixed
                            Continue For
                        End If
                        '#3555 add
                        If Not String.IsNullOrEmpty(outdoor.Address.SystemAddress) Then
                            Dim tubingsys As TubingSystem = outdoor.TubingSystem
                            Dim outdoorAddrs As New AddressCheck
                            outdoorAddrs.UnitObject = outdoor
                            outdoorAddrs.IsGroupMember = False
                            outdoorAddrs.Address = outdoor.Address.SystemAddress
                            adrsChkList.Add(outdoorAddrs)
                        End If
                        'End Bug #3847 Change Start

                    Case TypeOf UnitObject Is IndoorUnit
                        ' Same key guard as the outdoor case; because the system address is part
                        ' of the formatted string, the same indoor number under two different
                        ' systems gives two different entries.
                        Dim indoor = CType(UnitObject, IndoorUnit)
                        '#3555 add
                        '#3555Fixed
                        If adrsChkList.Where(Function(a) Not a.IsGroupMember AndAlso TypeOf a.UnitObject Is IndoorUnit AndAlso
                                             CType(a.UnitObject, IndoorUnit).Key = indoor.Key).Count > 0 Then
                            Continue For
                        End If

                        If Not String.IsNullOrEmpty(indoor.Address.IndoorUnitAddress) Then
                            ' An indoor unit whose tubing system has no outdoor unit is left
                            ' out. The first one's system address is used, e.g.
                            ' system "1" and indoor "5" give "System Address:1 - IndoorUnit
                            ' Address:5".
                            Dim outdoors As OutdoorUnit = indoor.TubingSystem.OutdoorUnits.FirstOrDefault()
                            If outdoors Is Nothing Then
                                Continue For
                            End If
                            Dim indoorAddrs As New AddressCheck
                            '#3555 mod
                            Dim indoorUnitAddrs As String = String.Format(_fmt_IndoorUnitAddress, outdoors.Address.SystemAddress, indoor.Address.IndoorUnitAddress)

                            'Bug #3555 Change Start
                            indoorAddrs.UnitObject = indoor
                            indoorAddrs.IsGroupMember = False
                            indoorAddrs.Address = indoorUnitAddrs
                            adrsChkList.Add(indoorAddrs)
                            'End Bug #3555 Change Start
                        End If

                    ' Leak detectors, ventilators and ERV kits all use the shared _sysAdrsVntErv
                    ' as their system part instead of an outdoor unit's address, so equal indoor
                    ' numbers among these three kinds compare equal.
                    Case TypeOf UnitObject Is LeakDetectorIF
                        Dim leakDtct = CType(UnitObject, LeakDetectorIF)
                        '#3555Fixed
                        If adrsChkList.Where(Function(a) Not a.IsGroupMember AndAlso TypeOf a.UnitObject Is LeakDetectorIF AndAlso
                                             CType(a.UnitObject, LeakDetectorIF).Key = leakDtct.Key).Count > 0 Then
                            Continue For
                        End If

                        '#3555 mod
                        If Not String.IsNullOrEmpty(leakDtct.Address.IndoorUnitAddress) Then
                            Dim indoorUnitAddrs As String = String.Format(_fmt_IndoorUnitAddress, _sysAdrsVntErv, leakDtct.Address.IndoorUnitAddress)

                            Dim leaAdrs As New AddressCheck
                            'Bug #3555 Change Start
                            leaAdrs.UnitObject = leakDtct
                            leaAdrs.IsGroupMember = False
                            leaAdrs.Address = indoorUnitAddrs
                            adrsChkList.Add(leaAdrs)
                            'End Bug #3555 Change Start
                        End If

                    ' Same pattern as the leak detector: key guard, then the shared system part
                    ' plus the unit's own indoor address.
                    Case TypeOf UnitObject Is Ventilator
                        Dim Ventilatr = CType(UnitObject, Ventilator)
                        '#3555Fixed
                        If adrsChkList.Where(Function(a) Not a.IsGroupMember AndAlso TypeOf a.UnitObject Is Ventilator AndAlso
                                             CType(a.UnitObject, Ventilator).Key = Ventilatr.Key).Count > 0 Then
                            Continue For
                        End If

                        '#3555 mod
                        If Not String.IsNullOrEmpty(Ventilatr.Address.IndoorUnitAddress) Then
                            Dim indoorUnitAddrs As String = String.Format(_fmt_IndoorUnitAddress, _sysAdrsVntErv, Ventilatr.Address.IndoorUnitAddress)

                            Dim VntAdrs As New AddressCheck
                            'Bug #3555 Change Start
                            VntAdrs.UnitObject = Ventilatr
                            VntAdrs.IsGroupMember = False
                            VntAdrs.Address = indoorUnitAddrs
                            adrsChkList.Add(VntAdrs)
                            'End Bug #3555 Change Start
                        End If

                    ' Same pattern again for ERV kits, keyed on the ERV kit's Key.
                    Case TypeOf UnitObject Is ERVKit
                        Dim erv = CType(UnitObject, ERVKit)
                        '#3555Fixed
                        If adrsChkList.Where(Function(a) Not a.IsGroupMember AndAlso TypeOf a.UnitObject Is ERVKit AndAlso
                                             CType(a.UnitObject, ERVKit).Key = erv.Key).Count > 0 Then
                            Continue For
                        End If

                        '#3555 mod
                        If Not String.IsNullOrEmpty(erv.Address.IndoorUnitAddress) Then
                            Dim indoorUnitAddrs As String = String.Format(_fmt_IndoorUnitAddress, _sysAdrsVntErv, erv.Address.IndoorUnitAddress)

                            Dim ervAdrs As New AddressCheck
                            'Bug #3555 Change Start
                            ervAdrs.UnitObject = erv
                            ervAdrs.IsGroupMember = False
                            ervAdrs.Address = indoorUnitAddrs
                            adrsChkList.Add(ervAdrs)
                            'End Bug #3555 Change Start
                        End If

                End Select
            Next
        End If

    End Sub


    '#1382対応 アドレス重複判定
    Public Shared Function IsDuplicateAddress(ByRef adrsList As List(Of String), adrs As String) As Boolean
        ' Tests and records in one call: a new address is appended to adrsList and False is
        ' returned, so calling twice with the same string gives False and then True. Null or empty
        ' addresses are never recorded and never reported as duplicates.
        Dim isDpl As Boolean = False
        If String.IsNullOrEmpty(adrs) Then
            Return isDpl
        End If

        If Not adrsList.Contains(adrs) Then
            adrsList.Add(adrs)
            isDpl = False
        Else
            '#1382Revised
            isDpl = True
        End If

        Return isDpl

    End Function

    '#1382対応
    Public Shared Function GetSystemTabIndex(systemTabTextList As List(Of String), tabText As String) As Integer
        ' Linear search for the zero-based position of the first equal tab text. Example with
        ' {"A","B"}: "B" gives 1 and "C" gives 2, the count, so unknown systems sort last.
        Dim index As Integer = 0
        For Each tabString In systemTabTextList
            If tabString = tabText Then
                Exit For
            End If
            index += 1
        Next
        Return index

    End Function

    ''' <summary>
    ''' Reads the shared instance and returns Nothing unless the instance, its thumbnail groups and
    ''' its controller images all exist.
    ''' </summary>
    Public Shared Function GetThumbnailGroups() As ThumbnailImageGroups
        Dim result As ThumbnailImageGroups = Nothing
        If _instance Is Nothing Then
            Return result
        End If
        If _instance._thumbnailGroups Is Nothing Then
            Return result
        End If
        If _instance._controllerImages Is Nothing Then
            Return result
        End If
        Return _instance._thumbnailGroups
    End Function

    Public Sub JoinWithRS485(activeActionShapes As SdoShapeCollection)
        Dim shapeKeys As New List(Of Integer)
        ' Only image shapes that map to a controller image add a key; every other selected shape
        ' is ignored.
        For Each actionShape As SdoShape In activeActionShapes.Where(Function(shape) TypeOf shape Is SdoImageShape)
            Dim ccImg As CentralControllerImage = _controllerImages.SearchControllerImageKey(actionShape.Key)
            If ccImg IsNot Nothing Then
                shapeKeys.Add(ccImg.Key)
            End If

        Next
        ' Records the join for the collected keys, then redraws the controllers and the thumbnail
        ' groups' page so the new connection shows.
        _controllerImages.AddJoinRs485(shapeKeys)
        RefreshDraw()
        _thumbnailGroups.TubingSystem.SdoPage.Draw()

    End Sub

    ''' <summary>
    ''' Finds the touch screen serving a NET Relay Interface. It first looks for a child that is a
    ''' touch screen or an old BACnet controller. Failing that, it searches every controller with
    ''' the same RS-485 join value and takes the first such child found. Returns Nothing for a null
    ''' or non-relay image or when nothing matches.
    ''' </summary>
    Private Function GetNetRelayTouchScreen(ccImgNetRelay As CentralControllerImage) As CentralControllerImage
        Dim netTs As CentralControllerImage = Nothing

        If ccImgNetRelay Is Nothing Then
            Return netTs
        End If
        If Not ccImgNetRelay.IsNetRelayInterface Then
            '' NET Relay Interface以外は対象外(使用しない）
            Return netTs
        End If

        Dim netTouchScreen As CentralControllerImage = Nothing
        '#3793 add
        Dim tchsImageKeys = From tchsKey In ControllerImages.Where(Function(ccImg)
                                                                       Return ccImg.IsTouchScreen OrElse
                                                                       ccImg.IsOldBacNet
                                                                   End Function)
                            Select tchsKey.Key

        netTouchScreen = (From keys In ccImgNetRelay.ChildKeys
                          Where tchsImageKeys.Contains(keys)
                          Select ControllerImages.Item(keys)).FirstOrDefault()

        ' Example: relays R1 and R2 share join value 3; R1 has no touch-screen child but R2 has T,
        ' so T is returned for R1. Controllers are tried in the enumeration order of
        ' JoinRs485Setting.
        If netTouchScreen Is Nothing AndAlso
            ControllerImages.JoinRs485Setting.ContainsKey(ccImgNetRelay.Key) Then
            '#3793 add
            Dim rs485Joint = ControllerImages.JoinRs485Setting(ccImgNetRelay.Key)
            Dim jointAddress = (From keyValue In ControllerImages.JoinRs485Setting
                                Where keyValue.Value = rs485Joint
                                Select ControllerImages.Item(keyValue.Key))

            For Each ccImg In jointAddress
                Dim adrsSelect = (From keys In ccImg.ChildKeys
                                  Where tchsImageKeys.Contains(keys)
                                  Select ControllerImages.Item(keys))

                If adrsSelect.Any Then
                    netTouchScreen = adrsSelect.FirstOrDefault
                    Exit For
                End If
            Next
            If netTouchScreen IsNot Nothing Then
                netTs = netTouchScreen
            End If
        End If

        Return netTs
    End Function
    ''' <summary>
    ''' Picks the controller that owns address settings for the target's group; returns Nothing for
    ''' a null target or a negative AddressKey.
    ''' </summary>
    Public Function GetAdrsSettinMngr(targetCCImg As CentralControllerImage) As CentralControllerImage
        Dim ccImg As CentralControllerImage = Nothing

        If targetCCImg Is Nothing Then
            Return ccImg
        End If
        If targetCCImg.AddressKey < 0 Then
            Return ccImg
        End If

        Dim ccImages As List(Of CentralControllerImage) = _instance.ControllerImages.GetControllers(targetCCImg.GroupKey)
        ' Controllers are tried from highest pin Y down, and the first one with an address type or
        ' that is a touch screen wins.
        Dim selectCCImg = From ccImage In ccImages
                          Order By ccImage.ImageShape.Pin.Y Descending
                          Select ccImage
        For Each ccImage In selectCCImg
            Dim ccType As ControllerTypeKeys = ccImage.GetAddressType(True)
            If ccType <> ControllerTypeKeys.None OrElse ccImage.IsTouchScreen Then
                ccImg = ccImage
                Exit For
            End If
        Next

        ' Fallback takes the first non-PC, non-hub controller in the same order. If it is a NET
        ' Relay Interface, the result is its touch screen, which can be Nothing. Otherwise the
        ' result is the target itself, which also covers the case where no such controller exists.
        If ccImg Is Nothing Then
            Dim ccImgInrf = (From ccImage In selectCCImg
                             Where Not ccImage.IsPC AndAlso Not ccImage.IsHubSwitch).FirstOrDefault
            If ccImgInrf IsNot Nothing AndAlso ccImgInrf.IsNetRelayInterface Then
                ccImg = _instance.GetNetRelayTouchScreen(ccImgInrf)
            Else
                ccImg = targetCCImg
            End If

        End If
        Return ccImg
    End Function

    ''' <summary>
    ''' サムネイル領域: X は全サムネイルの左端、Right は右端(GetGetMinMaxX)
    ''' </summary>
    Public ReadOnly Property AreaRect() As RectangleF
        Get
            ' Y and height are zero, so only the horizontal extent matters; GetContextMenu uses
            ' its X for the left-of-thumbnails test.
            Dim minMaxX As Double() = _thumbnailGroups.GetGetMinMaxX()
            Return RectangleF.FromLTRB(CSng(minMaxX(0)), 0, CSng(minMaxX(1)), 0)
        End Get
    End Property

    ''' <summary>
    ''' 選択図形に応じた右クリックメニューの種類を返します
    ''' </summary>
    ''' <param name="selection">選択図形</param>
    ''' <param name="isAddressSettable">アドレス設定画面を開けるか(MouseDoubleClickと同じ判定)</param>
    Public Function GetContextMenu(ByVal selection As IEnumerable(Of SdoShape), ByRef isAddressSettable As Boolean) As ContextType
        ' Reset first so that every early return reports the dialog as not openable.
        isAddressSettable = False
        If _thumbnailGroups Is Nothing OrElse _controllerImages Is Nothing Then Return ContextType.None
        Dim imageShapes As List(Of SdoImageShape) = selection.OfType(Of SdoImageShape)().ToList
        If Not imageShapes.Any Then Return ContextType.None

        ' 集中制御機器: 複数選択は RS485 連結(JoinWithRS485)のみ
        Dim controllers As List(Of CentralControllerImage) = imageShapes.Select(Function(shape) _controllerImages.SearchControllerImageKey(shape.Key)).Where(Function(image) image IsNot Nothing).ToList
        ' If any selected shape is a controller, this branch decides, and thumbnails in the same
        ' selection are ignored.
        If controllers.Any Then
            If controllers.Count > 1 Then
                ' The join menu needs every selected image to be a controller and each one to be a
                ' NET Relay Interface; for example, two relays plus a thumbnail give None.
                If controllers.Count = imageShapes.Count AndAlso controllers.All(Function(image) image.IsNetRelayInterface) Then Return ContextType.JoinWithRS485
                Return ContextType.None
            End If
            ' Check order matters: relay, then manager, then left side, else plain controller, so
            ' a manager placed left of the area still gets the Manager menu.
            Dim controller As CentralControllerImage = controllers.First
            isAddressSettable = controller.GetAddressType(True) <> ControllerTypeKeys.None
            ' 中継インターフェースは中継IFアドレス設定(RelayInterfaceDialog)
            If controller.IsNetRelayInterface Then Return ContextType.InterfaceOnly
            ' マネージャーは TCC-Link1(左)・2(右)の両方から外せる
            If controller.IsManager Then Return ContextType.Manager
            ' サムネイル領域の左にあるものが TCC-Link1 の機器
            If controller.ImageShape.Pin.X < AreaRect.X Then Return ContextType.TCCLinkedContoller
            Return ContextType.Contoller
        End If

        ' サムネイル(系統)
        Dim thumbs As List(Of ThumbnailImage) = imageShapes.Select(Function(shape) _thumbnailGroups.FindThumbnailImage(shape)).Where(Function(thumb) thumb IsNot Nothing AndAlso thumb.group IsNot Nothing).ToList
        If Not thumbs.Any Then Return ContextType.Attachment
        ' The address dialog is offered only for exactly one thumbnail, matching MouseDoubleClick,
        ' which opens the first one.
        isAddressSettable = (thumbs.Count = 1)
        ' 他の系統と同じグループにある(ThumbnailImageGroupReset で外せる)
        Dim inGroups As Boolean = thumbs.Any(Function(thumb) thumb.group.Items.Count > 1)
        ' グループに管理コントローラー(RemoveThisTCCLinkFromSmartCompliantManagers の対象)がある
        Dim withManagers As Boolean = thumbs.Any(Function(thumb) _controllerImages.Any(Function(image) image.IsManager AndAlso image.GroupKey = thumb.group.Key))
        ' The two flags give four menus, with the combined case checked first so it isn't hidden
        ' by either single one.
        If inGroups AndAlso withManagers Then Return ContextType.ThumbnailGroupsAndContainSmartCompliantManagers
        If withManagers Then Return ContextType.ContainSmartCompliantManagers
        If inGroups Then Return ContextType.ThumbnailGroups
        Return ContextType.Thumbnail
    End Function

    ''' <summary>
    ''' 選択図形(集中制御機器またはサムネイル)のアドレス設定画面を初期化します
    ''' </summary>
    ''' <returns>初期化した場合 True</returns>
    Public Function MouseDoubleClick(ByVal selection As IEnumerable(Of SdoShape), ByVal dialog As IAddressSettingDialog) As Boolean
        ' Only the first image shape in the selection is used.
        If _thumbnailGroups Is Nothing OrElse _controllerImages Is Nothing Then Return False
        Dim shape As SdoImageShape = selection.OfType(Of SdoImageShape)().FirstOrDefault
        If shape Is Nothing Then Return False

        Dim controller As CentralControllerImage = _controllerImages.SearchControllerImageKey(shape.Key)
        ' A controller takes precedence over a thumbnail for the same shape.
        If controller IsNot Nothing Then
            Dim controllerType As ControllerTypeKeys = controller.GetAddressType(True)
            If controllerType = ControllerTypeKeys.None Then Return False
            ' 管理アドレス表を作成・更新する(AddressKey が未設定なら採番される)
            GetTCCLineObjectList(controller)
            ' _controllerAddress is indexed by AddressKey only after the call above has built the
            ' table, so swapping these two lines would read it too early.
            dialog.Initialize(_controllerAddress(controller.AddressKey), controllerType, controller)
            Return True
        End If

        Dim thumb As ThumbnailImage = _thumbnailGroups.FindThumbnailImage(shape)
        If thumb Is Nothing Then Return False
        Dim systemKey As Integer
        ' A numeric SystemKey names a tubing system, which is looked up by key among the systems
        ' of the thumbnail groups' own collection and opened on its first outdoor unit; a missing
        ' system or one without outdoor units returns False.
        If Integer.TryParse(thumb.SystemKey, systemKey) Then
            Dim ts As TubingSystem = _thumbnailGroups.TubingSystem.OwnerCollection.Where(Function(item) item.Key = systemKey).FirstOrDefault
            If ts Is Nothing OrElse Not ts.OutdoorUnits.Any Then Return False
            dialog.Initialize(ts.OutdoorUnits.First)
            Return True
        ElseIf thumb.SystemKey.StartsWith(_thumbnailHeatExchangerTagKey) Then
            Dim ventilator As Tuple(Of TubingSystem, Ventilator) = getVentilatorInstance(thumb.SystemKey)
            If ventilator Is Nothing Then Return False
            dialog.Initialize(ventilator.Item2)
            Return True
        ElseIf thumb.SystemKey.StartsWith(_thumbnailERVKitTagKey) Then
            Dim ervkit As Tuple(Of TubingSystem, ERVKit) = getERVKitInstance(thumb.SystemKey)
            If ervkit Is Nothing Then Return False
            dialog.Initialize(ervkit.Item2)
            Return True
        End If
        Return False
    End Function
End Class
