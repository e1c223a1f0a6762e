' Collects, for one central controller image, the equipment reachable over each connected line,
' pairing each unit with its line number, and keeps a per-controller address table in step with
' that list. GetTCCLineObjectList finds or creates the controller's address table, then walks
' every thumbnail group connected to the controller. It resolves each thumbnail's system key to a
' tubing system, a ventilator or an ERV kit, and either adds an address entry or refreshes the
' line number and relay address of the existing one. GetTopRelayOwnline supplies that relay
' address for each group. The address tables live in _controllerAddress, and _controllerAddressKey
' issues their keys.
Option Strict Off


Imports Belnedex.DrawingObjects

Partial Public Class CentralControl


#Region "Get Centra Control Address from LineNo"
    ''' <summary>
    ''' Returns Nothing for a Nothing controller. The result is not deduplicated, so a unit reached
    ''' through several lines or groups appears once per line. Outdoor units are listed but get no
    ''' address entry.
    ''' </summary>
    Public Function GetTCCLineObjectList(controller As CentralControllerImage) As List(Of KeyValuePair(Of Integer, Object))
        If Not controller Is Nothing Then
            Dim lstTCC As New List(Of KeyValuePair(Of Integer, Object))

            Dim ctrlAddr As ControllerAddressItems
            ' A negative AddressKey means no table exists yet. The issued key is later passed to
            ' Item to fetch this same table, so the counter and the collection's positions must
            ' advance together.
            If controller.AddressKey < 0 Then
                ctrlAddr = New ControllerAddressItems(_thumbnailGroups.TubingSystem.Document, _thumbnailGroups.TubingSystem)
                Me._controllerAddress.Add(ctrlAddr)
                controller.AddressKey = _controllerAddressKey
                _controllerAddressKey += 1
            Else
                ctrlAddr = _controllerAddress.Item(controller.AddressKey)
            End If
            ' Keys are group keys; each info carries the line number and the thumbnail group key
            ' used below.
            Dim lineNoDic As Dictionary(Of Integer, List(Of CentralControllerImages.ConnectLineNoInfo)) = ControllerImages.GetGroupKeysConnectController(controller.ImageShape)
            For Each groupKey As KeyValuePair(Of Integer, List(Of CentralControllerImages.ConnectLineNoInfo)) In lineNoDic
                For Each lineInfo As CentralControllerImages.ConnectLineNoInfo In groupKey.Value
                    Dim lineNo As Integer = lineInfo.LineNo
                    Dim thmImgGroup As ThumbnailImageGroup = _thumbnailGroups(lineInfo.GroupKey)
                    ' All units in the group share one relay address, which stays 0 when the group
                    ' has no net relay interface controller.
                    Dim TopOnlineTCC As CentralControllerImage = GetTopRelayOwnline(thmImgGroup)

                    Dim relayAddress As Integer = 0
                    If Not TopOnlineTCC Is Nothing Then
                        relayAddress = TopOnlineTCC.NetRelayAddress
                    End If
                    For Each itemIden As ThumbnailImage In thmImgGroup.Items
                        Dim systemKey As Integer
                        ' A numeric key names a tubing system. The match compares Key.ToString
                        ' with the raw text, so "07" parses but cannot match a system whose key
                        ' prints as "7", and it is skipped.
                        If Integer.TryParse(itemIden.SystemKey, systemKey) Then
                            Dim tsTemp As TubingSystem = _thumbnailGroups.TubingSystem.OwnerCollection.Where(Function(ts) ts.Key.ToString = itemIden.SystemKey).FirstOrDefault
                            If Not tsTemp Is Nothing Then
                                For Each odu As OutdoorUnit In tsTemp.OutdoorUnits
                                    lstTCC.Add(New KeyValuePair(Of Integer, Object)(lineNo, odu))
                                Next
                                For Each idu As IndoorUnit In tsTemp.IndoorUnits
                                    ' Indoor units and leak detectors are matched with Equals,
                                    ' while ventilators and ERV kits below are matched by
                                    ' reference with Is.
                                    Dim addrCtrl As ControllerAddressItem = ctrlAddr.Where(Function(item) item.LinkedObject.Equals(idu)).FirstOrDefault
                                    If addrCtrl Is Nothing Then
                                        addControllerAddressItem(ctrlAddr, idu, tsTemp, lineNo, relayAddress)
                                    Else
                                        addrCtrl.SystemName = tsTemp.SystemName
                                        ' For example, system "S1" with an indoor unit whose Order
                                        ' is 3 gives "S1-3".
                                        addrCtrl.IndoorUnitNumber = String.Format("{0}-{1}", tsTemp.SystemName, idu.Order.ToString)
                                        addrCtrl.LINE_No = lineNo
                                        addrCtrl.RelayInterfaceAddress = relayAddress
                                    End If
                                    lstTCC.Add(New KeyValuePair(Of Integer, Object)(lineNo, idu))
                                Next
                                'Add leak detector interface
                                For Each leakDetector As LeakDetectorIF In tsTemp.LeakDetectorIFs
                                    Dim addrCtrl As ControllerAddressItem = ctrlAddr.Where(Function(item) item.LinkedObject.Equals(leakDetector)).FirstOrDefault
                                    If addrCtrl Is Nothing Then
                                        addControllerAddressItemLeakDetectorIF(ctrlAddr, leakDetector, tsTemp, lineNo, relayAddress)
                                    Else
                                        addrCtrl.SystemName = tsTemp.SystemName
                                        addrCtrl.LINE_No = lineNo
                                        addrCtrl.RelayInterfaceAddress = relayAddress
                                    End If
                                    lstTCC.Add(New KeyValuePair(Of Integer, Object)(lineNo, leakDetector))
                                Next
                            End If
                        ElseIf itemIden.SystemKey.StartsWith(_thumbnailHeatExchangerTagKey) Then
                            Dim ventilator = getVentilatorInstance(itemIden.SystemKey)
                            If Not ventilator Is Nothing Then
                                ' Item1 is passed as the owning system and Item2 is the unit
                                ' itself, the same order as the ERV kit tuple below.
                                Dim addrCtrl = ctrlAddr.Where(Function(item) item.LinkedObject Is ventilator.Item2).FirstOrDefault
                                If addrCtrl Is Nothing Then
                                    addControllerAddressItemVentilator(ctrlAddr, ventilator.Item2, ventilator.Item1, lineNo, relayAddress)
                                Else
                                    addrCtrl.LINE_No = lineNo
                                    addrCtrl.RelayInterfaceAddress = relayAddress
                                End If
                                lstTCC.Add(New KeyValuePair(Of Integer, Object)(lineNo, ventilator.Item2))
                            End If

                        ElseIf itemIden.SystemKey.StartsWith(_thumbnailERVKitTagKey) Then
                            'Get Ervkit
                            Dim ervkit As Tuple(Of TubingSystem, ERVKit) = getERVKitInstance(itemIden.SystemKey)
                            If Not ervkit Is Nothing Then
                                Dim addrCtrl = ctrlAddr.Where(Function(item) item.LinkedObject Is ervkit.Item2).FirstOrDefault
                                If addrCtrl Is Nothing Then
                                    addControllerAddressItemERVKit(ctrlAddr, ervkit.Item2, ervkit.Item1, lineNo, relayAddress)
                                Else
                                    addrCtrl.LINE_No = lineNo
                                    addrCtrl.RelayInterfaceAddress = relayAddress
                                End If
                                lstTCC.Add(New KeyValuePair(Of Integer, Object)(lineNo, ervkit.Item2))
                            End If
                        End If

                    Next
                Next
            Next

            Return lstTCC
        End If
        Return Nothing
    End Function


    Public Function GetTopRelayOwnline(thmImgGroup As ThumbnailImageGroup) As CentralControllerImage
        Dim result As CentralControllerImage = Nothing

        ' Searches the shared _instance's controller images, not this object's. Sorting by
        ' descending pin Y makes the relay interface with the largest Y win; later matches are
        ' ignored after Exit For.
        For Each ccItem As CentralControllerImage In _instance._controllerImages.Where(Function(ccImg) ccImg.GroupKey = thmImgGroup.Key).OrderByDescending(Function(ccImg) ccImg.ImageShape.Pin.Y)
            If ccItem.IsNetRelayInterface Then
                result = ccItem
                Exit For
            End If
        Next

        ' Nothing when no controller in the group is a net relay interface, which callers must
        ' handle.
        Return result
    End Function

    Public Function CheckHasController(ByVal tsKey As Integer) As Boolean
        Return False
    End Function
#End Region
End Class
