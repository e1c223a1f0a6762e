' Keeps the central-controller address tables in step with the tubing systems and their units,
' saves and restores them as XML, and shows tooltips over controller images and control wiring.
' The tables live in _controllerAddress as ControllerAddressItems, one per saved Item element, and
' each row links to an indoor unit, leak detector interface, ventilator or ERV kit. Loading takes
' two steps: LoadXml clears all state, restores thumbnail groups and controller images, and only
' keeps the ControllerAddress element; LoadXmlControllerAddress later rebuilds the rows by
' resolving each saved system name and unit key against the loaded tubing systems. The add helpers
' build one row each and are used by that loader. Option Strict Off lets late-bound members such
' as unit.Address compile.
Option Strict Off
Option Explicit On

Imports System.Drawing
Imports System.Windows.Forms

Imports Belnedex.DrawingObjects
Imports Belnedex.CadDrawing.Interop
Imports VALVIRIO.Common
Imports VALVIRIO.SystemDrawing.Model.Internal.GlobalModule

Partial Public Class CentralControl

    ''' <summary>
    ''' Removes every row, in every table, that links to an indoor unit or leak detector interface
    ''' of the given tubing system. Rows for that system's ventilators and ERV kits are left in
    ''' place.
    ''' </summary>
    Public Sub RemoveTsAdrsItm(ts As TubingSystem)

        ' The units are copied into a list first. When the system has none, the whole table scan
        ' is skipped.
        Dim tsIDUList As New List(Of IndoorUnit)
        tsIDUList.AddRange(ts.IndoorUnits.Select(Function(idu) idu))
        If tsIDUList.Any Then
            Dim tsAdrsList As New List(Of IndoorUnit)
            For Each items As ControllerAddressItems In _controllerAddress
                For Each indoor As IndoorUnit In tsIDUList
                    ' The table is queried again after each removal, so a unit that appears in
                    ' several rows loses all of them, one per pass. Nothing is removed while a
                    ' Where query over the table is still being enumerated.
                    While (items.Where(Function(item) item.LinkedObject.Equals(indoor)).Any)
                        Dim targetIDU As ControllerAddressItem = items.Where(
                        Function(row) row.LinkedObject.Equals(indoor)
                                ).FirstOrDefault
                        items.Remove(targetIDU)
                        tsAdrsList.Add(indoor)
                    End While
                Next
            Next
        End If

        ' The same removal runs for the system's leak detector interfaces.
        Dim tsLDIFList As New List(Of LeakDetectorIF)
        tsLDIFList.AddRange(ts.LeakDetectorIFs.Select(Function(idu) idu))
        If tsLDIFList.Any Then
            Dim tsLDIFAdrsList As New List(Of LeakDetectorIF)
            For Each items As ControllerAddressItems In _controllerAddress
                For Each ldif As LeakDetectorIF In tsLDIFList
                    While (items.Where(Function(item) item.LinkedObject.Equals(ldif)).Any)
                        Dim targetLDIF As ControllerAddressItem = items.Where(
                        Function(row) row.LinkedObject.Equals(ldif)
                                ).FirstOrDefault
                        items.Remove(targetLDIF)
                        tsLDIFAdrsList.Add(ldif)
                    End While
                Next
            Next
        End If

    End Sub

    ''' <summary>
    ''' Copies the centralization address of the unit (indoor unit, ventilator or ERV kit) into
    ''' every address row, in every table, that points at it. Like the other shared members it
    ''' does nothing until GetInstance has run.
    ''' </summary>
    Public Shared Sub UpdateControllerAddress(ByVal unit As Object)
        If _instance Is Nothing Then Exit Sub
        ' Address is resolved at run time, so unit must expose an Address member that holds a
        ' ControllerAddressItem.
        Dim address As ControllerAddressItem = unit.Address
        If address Is Nothing Then Exit Sub
        For Each items As ControllerAddressItems In _instance._controllerAddress
            ' Rows are matched by Equals against the unit. Only CentralizationAddress is copied,
            ' so the line number, relay address and tenant name stay as they were.
            For Each row As ControllerAddressItem In items.Where(Function(item) unit.Equals(item.LinkedObject))
                row.CentralizationAddress = address.CentralizationAddress
            Next
        Next
    End Sub

    ''' <summary>
    ''' Classifies a thumbnail by its SystemKey. A numeric key gives TubingSystem. A key with the
    ''' ERV kit tag prefix gives ERVKit, and one with the heat exchanger prefix gives Ventilator,
    ''' but only when the lookup finds an actual unit. A Nothing thumbnail, an unresolved lookup or
    ''' any other key gives None. For example, "12" gives TubingSystem.
    ''' </summary>
    Private Function GetSystemType(thumb As ThumbnailImage) As SystemTypes
        Dim result As SystemTypes = SystemTypes.None

        If thumb Is Nothing Then
            Return result
        End If

        Dim i As Integer = 0
        ' The numeric test runs before the prefix tests, so a purely numeric key always counts as
        ' a tubing system.
        If Integer.TryParse(thumb.SystemKey, i) Then
            result = SystemTypes.TubingSystem
        Else
            If thumb.SystemKey.StartsWith(_thumbnailERVKitTagKey) Then
                Dim t As Tuple(Of TubingSystem, ERVKit) = getERVKitInstance(thumb.SystemKey)
                If t Is Nothing Then
                    Return result
                End If
                If t.Item2 Is Nothing Then
                    Return result
                End If
                If Not (TypeOf t.Item2 Is ERVKit) Then
                    Return result
                End If

                result = SystemTypes.ERVKit
            ElseIf thumb.SystemKey.StartsWith(_thumbnailHeatExchangerTagKey) Then
                Dim t As Tuple(Of TubingSystem, Ventilator) = getVentilatorInstance(thumb.SystemKey)
                If t Is Nothing Then
                    Return result
                End If
                If t.Item2 Is Nothing Then
                    Return result
                End If
                If Not (TypeOf t.Item2 Is Ventilator) Then
                    Return result
                End If

                result = SystemTypes.Ventilator
            Else
                result = SystemTypes.None
            End If
        End If

        Return result
    End Function

    ''' <summary>
    ''' Shapes that are not central controller images are skipped. For each image, its child
    ''' connection rows are removed, its line setting is cleared, and its Discon settings are
    ''' removed, in that order.
    ''' </summary>
    Public Sub RemoveFromTCCLink2Right(activeActionShapes As SdoShapeCollection)

        For Each shape As SdoShape In activeActionShapes
            Dim ctrlImg As CentralControllerImage = _controllerImages.SearchControllerImageKey(shape.Key)
            If ctrlImg Is Nothing Then
                Continue For
            End If
            '「パッケージ室内機」吹出温度接続の上位コントローラに設定されている
            '  空調室内機(室内機・全熱交)の子機接続削除処理
            RemoveLine2AdrsItems(ctrlImg)

            Me._controllerImages.LineUnSetting(ctrlImg.Key)
            '「パッケージ室内機」吹出温度接続の上位コントローラに設定されている
            '  空調室内機(室内機・全熱交)のDiscon設定の削除処理
            RemoveDisconAdrs(ctrlImg)

        Next

        ' The selection is cleared only after the loop has visited every shape.
        Me._thumbnailGroups.TubingSystem.SdoPage.Selection.Clear()

        ' Only systems whose Text is exactly "Ventilators" or "ERV" have their wiring decoration
        ' redrawn. The comparison is case-sensitive.
        For Each tubing As TubingSystem In From ts In Me._thumbnailGroups.TubingSystem.OwnerCollection Where ts.Text = "Ventilators" OrElse ts.Text = "ERV"
            tubing.DrawWiringDecoration(False)
        Next

        ' The model is refreshed first, and then the tubing system page is drawn.
        RefreshDraw()

        Me._thumbnailGroups.TubingSystem.SdoPage.Draw()

    End Sub

    ''' <summary>
    ''' Writes three child elements in a fixed order: ThumbnailImageGroups, CentralControllerImages
    ''' and ControllerAddress. Under ControllerAddress there is one Item per table and one Data per
    ''' row. LoadXml and LoadXmlControllerAddress read these elements by the same names.
    ''' </summary>
    Public Sub AppendXml(ByVal parent As System.Xml.XmlElement)
        Dim elem As System.Xml.XmlElement

        elem = XmlTools.AppendElement(parent, "ThumbnailImageGroups")
        Me._thumbnailGroups.AppendXml(elem)

        elem = XmlTools.AppendElement(parent, "CentralControllerImages")
        Me._controllerImages.AppendXml(elem)

        elem = XmlTools.AppendElement(parent, "ControllerAddress")
        ' Index records each table's position (0, 1, 2 and so on). LoadXmlControllerAddress does
        ' not read it; it rebuilds the tables in document order.
        Dim tsIndex = 0
        For Each controllerAddressItem As ControllerAddressItems In Me._controllerAddress
            Dim controllerAddressItemXml As Xml.XmlElement = XmlTools.AppendElement(elem, "Item")
            XmlTools.AppendValue(controllerAddressItemXml, "Index", tsIndex)
            For Each item As ControllerAddressItem In controllerAddressItem
                Dim controllerAddressDataItemXml As Xml.XmlElement = XmlTools.AppendElement(controllerAddressItemXml, "Data")
                ' A row whose linked object is none of the four handled types is still written,
                ' with an empty key and type.
                Dim linkedObjectKey As String = String.Empty
                Dim linkedObjectType As String = String.Empty

                If TypeOf item.LinkedObject Is IndoorUnit Then
                    Dim idu As IndoorUnit = CType(item.LinkedObject, IndoorUnit)

                    ' The type is stored as the enum's integer value. On load it is matched
                    ' against these same ObjectTypeKeys values, so renumbering the enum breaks
                    ' files already saved.
                    linkedObjectType = CInt(idu.ObjectType)
                    ' The loader turns this key back with CInt, so the key text must be numeric.
                    linkedObjectKey = idu.Key
                ElseIf TypeOf item.LinkedObject Is LeakDetectorIF Then
                    Dim ldif As LeakDetectorIF = CType(item.LinkedObject, LeakDetectorIF)

                    linkedObjectType = CInt(ldif.ObjectType)
                    linkedObjectKey = ldif.Key
                ElseIf TypeOf item.LinkedObject Is Ventilator Then
                    Dim vnt As Ventilator = CType(item.LinkedObject, Ventilator)

                    linkedObjectType = CInt(vnt.ObjectType)
                    linkedObjectKey = vnt.Key
                ElseIf TypeOf item.LinkedObject Is ERVKit Then
                    Dim ervK As ERVKit = CType(item.LinkedObject, ERVKit)

                    linkedObjectType = CInt(ervK.ObjectType)
                    linkedObjectKey = ervK.Key
                End If

                ' Key is written but LoadXmlControllerAddress never reads it back.
                XmlTools.AppendValue(controllerAddressDataItemXml, "Key", item.Key)
                ' On load, the system is found by this name through ItemOfText. A row whose name
                ' matches no loaded system is dropped.
                XmlTools.AppendValue(controllerAddressDataItemXml, "System", item.SystemName)
                XmlTools.AppendValue(controllerAddressDataItemXml, "LinkedObjectKey", linkedObjectKey)
                ' The element name starts with a lowercase l, and the loader reads it by that
                ' exact spelling.
                XmlTools.AppendValue(controllerAddressDataItemXml, "linkedObjectType", linkedObjectType)
                XmlTools.AppendValue(controllerAddressDataItemXml, "LINE_No", item.LINE_No)
                XmlTools.AppendValue(controllerAddressDataItemXml, "RelayInterfaceAddress", item.RelayInterfaceAddress)
                XmlTools.AppendValue(controllerAddressDataItemXml, "TenantName", item.TenantName)
                XmlTools.AppendValue(controllerAddressDataItemXml, "CentralizationAddress", item.CentralizationAddress)
            Next
            tsIndex += 1
        Next
    End Sub

    ''' <summary>
    ''' Clears all three stores and restores groups and controller images. A section missing from
    ''' the XML leaves its store empty.
    ''' </summary>
    Public Sub LoadXml(ByVal parent As Xml.XmlElement)

        Me._thumbnailGroups.Clear()
        Me._controllerImages.Clear()

        ' The address tables are emptied here but refilled only by LoadXmlControllerAddress.
        Me._controllerAddress.Clear()

        Dim elem As Xml.XmlElement
        elem = parent.Item("ThumbnailImageGroups")
        If elem IsNot Nothing Then
            Me._thumbnailGroups.LoadXml(elem)
        End If

        elem = parent.Item("CentralControllerImages")
        If elem IsNot Nothing Then
            Me._controllerImages.LoadXml(elem)
        End If
        ' Only root images (those without ParentKeys) are attached to their group. A group that
        ' already has a controller keeps it, so the first root image in collection order wins.
        For Each item As CentralControllerImage In From cci In Me._controllerImages Where Not cci.ParentKeys.Any()
            If Me._thumbnailGroups.Contains(item.GroupKey) Then
                Dim grp As ThumbnailImageGroup = Me._thumbnailGroups.Item(item.GroupKey)
                If Not grp.Controllers.Any Then
                    ' A weak reference is used, so the group does not keep the image alive;
                    ' _controllerImages holds it.
                    grp.Controllers.Add(New WeakReference(Of CentralControllerImage)(item))
                End If
            End If
        Next

        elem = parent.Item("ControllerAddress")
        If elem IsNot Nothing Then
            ' The element is kept for LoadXmlControllerAddress. It is reset to Nothing when
            ' absent, so a later rebuild cannot replay tables from an earlier load.
            _controllerAddressXml = elem
        Else
            _controllerAddressXml = Nothing
        End If

        RefreshDraw()

    End Sub
    ''' <summary>
    ''' Unlike UpdateControllerAddress it does not check _instance, so _instance must already be
    ''' set. Each call appends tables; only LoadXml clears them.
    ''' </summary>
    Public Shared Sub LoadXmlControllerAddress()
        Dim elem = _instance._controllerAddressXml
        If elem IsNot Nothing Then
            Dim tsAll = _instance._thumbnailGroups.TubingSystem.OwnerCollection
            For Each itsCntrlAdrs As Xml.XmlElement In elem.ChildNodes
                ' One table is added per Item element, even when none of its rows resolve, so the
                ' number and order of tables follow the file.
                Dim itemsCntrl As New ControllerAddressItems(_instance._thumbnailGroups.TubingSystem.Document, _instance._thumbnailGroups.TubingSystem)
                '_controllerAddressのControllerAddressItemsを作成
                _instance._controllerAddress.Add(itemsCntrl)
                Dim linkedObject As Object
                For Each item As Xml.XmlElement In itsCntrlAdrs.ChildNodes
                    'データの作成　TubingSystemからIndoorUnitを参照する
                    linkedObject = Nothing
                    ' A row is rebuilt only when its system is found and its key exists in that
                    ' system's collection for the stored type. Otherwise it is skipped. Example:
                    ' System "A", the indoor-unit type value and LinkedObjectKey "3" give a row
                    ' for indoor unit 3 of system "A".
                    Dim addr As ControllerAddressItem = Nothing
                    Dim tsName = XmlTools.GetValue(item, "System")
                    Dim ts = tsAll.ItemOfText(tsName)
                    If ts IsNot Nothing Then
                        Dim linkedKey = XmlTools.GetValue(item, "LinkedObjectKey")
                        Dim linkedType = XmlTools.GetValue(item, "linkedObjectType")
                        ' linkedType is text read from the file, compared with the integer enum
                        ' values under Option Strict Off conversion.
                        Select Case linkedType
                        Case CInt(ObjectTypeKeys.室内機)
                            If ts.IndoorUnits.Contains(CInt(linkedKey)) Then
                                linkedObject = ts.IndoorUnits.Item(CInt(linkedKey))
                                addr = _instance.addControllerAddressItem(itemsCntrl, CType(linkedObject, IndoorUnit), ts, 0, 0)
                            End If
                        Case CInt(ObjectTypeKeys.LeakDetectorIF)
                            If ts.LeakDetectorIFs.Contains(CInt(linkedKey)) Then
                                linkedObject = ts.LeakDetectorIFs.Item(CInt(linkedKey))
                                addr = _instance.addControllerAddressItemLeakDetectorIF(itemsCntrl, CType(linkedObject, LeakDetectorIF), ts, 0, 0)
                            End If
                        Case CInt(ObjectTypeKeys.全熱交換ユニット)
                            If ts.Ventilators.Contains(CInt(linkedKey)) Then
                                linkedObject = ts.Ventilators.Item(CInt(linkedKey))
                                addr = _instance.addControllerAddressItemVentilator(itemsCntrl, CType(linkedObject, Ventilator), ts, 0, 0)
                            End If
                        Case CInt(ObjectTypeKeys.ERVKit)
                            If ts.ERVKits.Contains(CInt(linkedKey)) Then
                                linkedObject = ts.ERVKits.Item(CInt(linkedKey))
                                addr = _instance.addControllerAddressItemERVKit(itemsCntrl, CType(linkedObject, ERVKit), ts, 0, 0)
                            End If
                        End Select
                        If addr IsNot Nothing Then
                            addr.LINE_No = XmlTools.GetValue(item, "LINE_No")
                            addr.RelayInterfaceAddress = XmlTools.GetValue(item, "RelayInterfaceAddress")
                            addr.TenantName = XmlTools.GetValue(item, "TenantName")
                            ' The saved centralization address overrides any value the helper
                            ' copied for GroupAddress "2".
                            addr.CentralizationAddress = XmlTools.GetValue(item, "CentralizationAddress")
                        End If
                    End If
                Next
            Next
            ' Set to the number of tables now held, including any that ended up with no rows.
            _instance._controllerAddressKey = _instance._controllerAddress.Count
        End If
    End Sub
    ''' <summary>
    ''' Hit-tests controller images first, and wire polylines only when no image is under the mouse.
    ''' When toolTip is Nothing, the first move just creates it (ByRef, so the caller keeps it) and
    ''' shows nothing. Tag remembers the kind of shape shown, and the text is refreshed only when
    ''' Tag is empty or holds the other kind.
    ''' </summary>
    Public Sub MouseMoveToolTip(ByVal sender As Object, ByVal e As Belnedex.DrawingObjects.SdoMouseEventArgs, ByRef toolTip As ToolTip, ByRef toolTipText As String, ByVal toolTipShowTime As Integer)

        Dim page As SdoPage = _thumbnailGroups.TubingSystem.SdoPage
        Dim worldPoint As New SdoPoint(e.WorldX, e.WorldY)
        Dim tgtImgShape As CentralControllerImage = _controllerImages.SearchControllerSdoPoint(worldPoint)

        '中央コントローラ
        If tgtImgShape IsNot Nothing Then

            If toolTip Is Nothing Then
                toolTip = New ToolTip
                toolTip.UseFading = True
                toolTip.ToolTipIcon = ToolTipIcon.Info
                toolTip.UseAnimation = True
                toolTip.OwnerDraw = True
            Else
                If toolTip.Tag Is Nothing OrElse Not (TypeOf toolTip.Tag Is SdoImageShape) Then
                    toolTip.Tag = tgtImgShape.ImageShape

                    ' The tooltip is anchored at the top centre of the image's rectangle,
                    ' converted to device coordinates, then shifted 15 pixels right and down.
                    Dim screenPoint As Point = page.ScreenDevice.GetDevicePoint((tgtImgShape.ImageShape.RectRegion.X1 + tgtImgShape.ImageShape.RectRegion.X2) / 2, tgtImgShape.ImageShape.RectRegion.Y1)
                    screenPoint.Offset(15, 15)

                    Dim title As String = tgtImgShape.Master.ModelNumber
                    Dim text As String = tgtImgShape.Master.Name
                    ' The title is the master's model number, falling back to its name when blank.
                    ' The body text is always the name.
                    If title.Trim = String.Empty Then
                        title = tgtImgShape.Master.Name
                    End If

                    toolTip.ToolTipTitle = title
                    toolTipText = text
                    toolTip.Show(text, page.Window, screenPoint, toolTipShowTime)

                End If
            End If
        Else
            ' The wire lookup converts e.Location to world coordinates, while the image lookup
            ' above uses e.WorldX and e.WorldY.
            Dim tgtLinkShape As SdoPolylineShape = TryCast(page.Shapes.Search(page.ScreenDevice.GetWorldPoint(e.Location)), SdoPolylineShape)
            If (tgtLinkShape IsNot Nothing) AndAlso (tgtLinkShape.Tag IsNot Nothing) Then

                If toolTip Is Nothing Then
                    toolTip = New ToolTip
                    toolTip.UseFading = True
                    toolTip.ToolTipIcon = ToolTipIcon.Info
                    toolTip.UseAnimation = True
                    toolTip.OwnerDraw = True
                Else
                    If toolTip.Tag Is Nothing OrElse Not (TypeOf toolTip.Tag Is SdoPolylineShape) Then
                        toolTip.Tag = tgtLinkShape

                        Dim screenPoint As Point = e.Location
                        screenPoint.Offset(15, 15)

                        Dim title As String = ""
                        Dim text As String = ""
                        ' A tagged polyline must carry a ControlWire, or DirectCast throws. The
                        ' title stays empty, and a wire type not listed leaves the text empty too.
                        Dim ctrlLnk As ControlWire = DirectCast(tgtLinkShape.Tag, ControlWire)
                        If ctrlLnk IsNot Nothing Then
                            Select Case ctrlLnk.Type
                                Case ControlWireTypeKeys.CentralControl_Ethernet
                                    text = "Ethernet"
                                Case ControlWireTypeKeys.CentralControl_RS485
                                    text = "RS485"
                                Case ControlWireTypeKeys.CentralControl_ScheduleTimerWiring
                                    text = "Schedule Timer Wiring"
                                Case ControlWireTypeKeys.CentralControl_TccLink
                                    text = "TCC Link"
                            End Select
                        End If

                        toolTip.ToolTipTitle = title
                        toolTipText = text
                        toolTip.Show(text, page.Window, screenPoint, toolTipShowTime)

                    End If
                End If
            ElseIf toolTip IsNot Nothing Then
                ' Clearing Tag lets the next hover over any shape show its tooltip again.
                toolTip.Hide(page.Window)
                toolTip.Tag = Nothing
            End If
        End If
    End Sub

    ''' <summary>
    ''' Appends a row through items.Add, links it to the indoor unit and copies its unit address.
    ''' When the unit's GroupAddress is "2", the centralization address and tenant come from the
    ''' first indoor unit in the system with GroupAddress "2", which can be the unit itself.
    ''' IndoorUnitNumber is the system name, a dash and Order; for example, system "A", order 4
    ''' gives "A-4".
    ''' </summary>
    Private Function addControllerAddressItem(
        ByRef items As ControllerAddressItems,
        ByVal indoor As IndoorUnit, ByVal ts As TubingSystem, ByVal lineNo As Integer, ByVal relayAddress As Integer) As ControllerAddressItem
        Dim indoorTemp = indoor
        Dim rowItem As ControllerAddressItem = items.Add
        rowItem.LinkedObject = indoorTemp
        rowItem.IndoorUnitAddress = indoorTemp.Address.IndoorUnitAddress
        If indoorTemp.Address.GroupAddress = "2" Then
            Dim idlc = ts.IndoorUnits.Where(Function(idu) idu.Address.GroupAddress = indoorTemp.Address.GroupAddress)
            If idlc.Any Then
                rowItem.CentralizationAddress = idlc.First.Address.CentralizationAddress
                rowItem.TenantName = idlc.First.Address.TenantName
            End If
        End If
        rowItem.SystemName = ts.SystemName
        rowItem.IndoorUnitNumber = ts.SystemName & "-" & indoorTemp.Order.ToString
        rowItem.LINE_No = lineNo
        rowItem.RelayInterfaceAddress = relayAddress

        Return rowItem
    End Function

    ''' <summary>
    ''' Leak detector rows get no group-based copy and no IndoorUnitNumber. They carry only the unit
    ''' address, system name, line number and relay address.
    ''' </summary>
    Private Function addControllerAddressItemLeakDetectorIF(
        ByRef items As ControllerAddressItems,
        ByVal ldif As LeakDetectorIF, ByVal ts As TubingSystem, ByVal lineNo As Integer, ByVal relayAddress As Integer) As ControllerAddressItem
        Dim rowItem As ControllerAddressItem = items.Add
        rowItem.LinkedObject = ldif
        rowItem.IndoorUnitAddress = ldif.Address.IndoorUnitAddress
        rowItem.SystemName = ts.SystemName
        rowItem.LINE_No = lineNo
        rowItem.RelayInterfaceAddress = relayAddress

        Return rowItem
    End Function

    ''' <summary>
    ''' Follows the indoor-unit rule, but the GroupAddress "2" source is still looked up among the
    ''' system's indoor units, not its ventilators. IndoorUnitNumber uses Key instead of Order, so
    ''' key 7 in system "A" gives "A-7".
    ''' </summary>
    Private Function addControllerAddressItemVentilator(
        ByRef items As ControllerAddressItems,
        ByVal vent As Ventilator, ByVal ts As TubingSystem, ByVal lineNo As Integer, ByVal relayAddress As Integer) As ControllerAddressItem
        Dim ventilatorTemp = vent
        Dim rowItem As ControllerAddressItem = items.Add
        rowItem.LinkedObject = ventilatorTemp
        rowItem.IndoorUnitAddress = ventilatorTemp.Address.IndoorUnitAddress
        If ventilatorTemp.Address.GroupAddress = "2" Then
            Dim idlc = ts.IndoorUnits.Where(Function(idu) idu.Address.GroupAddress = ventilatorTemp.Address.GroupAddress)
            If idlc.Any Then
                rowItem.CentralizationAddress = idlc.First.Address.CentralizationAddress
                rowItem.TenantName = idlc.First.Address.TenantName
            End If
        End If
        rowItem.SystemName = ts.SystemName
        rowItem.IndoorUnitNumber = ts.SystemName & "-" & ventilatorTemp.Key.ToString
        rowItem.LINE_No = lineNo
        rowItem.RelayInterfaceAddress = relayAddress

        Return rowItem
    End Function

    ''' <summary>
    ''' Works like the ventilator helper for an ERV kit, with the same indoor-unit lookup for
    ''' GroupAddress "2" and the kit's Key in IndoorUnitNumber.
    ''' </summary>
    Private Function addControllerAddressItemERVKit(
        ByRef items As ControllerAddressItems,
        ByVal kit As ERVKit, ByVal ts As TubingSystem, ByVal lineNo As Integer, ByVal relayAddress As Integer) As ControllerAddressItem
        Dim ervKitTemp = kit
        Dim rowItem As ControllerAddressItem = items.Add
        rowItem.LinkedObject = ervKitTemp
        rowItem.IndoorUnitAddress = ervKitTemp.Address.IndoorUnitAddress
        If ervKitTemp.Address.GroupAddress = "2" Then
            Dim idlc = ts.IndoorUnits.Where(Function(idu) idu.Address.GroupAddress = ervKitTemp.Address.GroupAddress)
            If idlc.Any Then
                rowItem.CentralizationAddress = idlc.First.Address.CentralizationAddress
                rowItem.TenantName = idlc.First.Address.TenantName
            End If
        End If
        rowItem.SystemName = ts.SystemName
        rowItem.IndoorUnitNumber = ts.SystemName & "-" & ervKitTemp.Key.ToString
        rowItem.LINE_No = lineNo
        rowItem.RelayInterfaceAddress = relayAddress

        Return rowItem
    End Function
End Class
