' Two checks for tubing system errors. The first counts how many RS485 settings share each value.
' It then compares that count against the relay interface limit of touch-screen or old BacNet
' child controllers and flags any that are over it. The second resolves a key to a tubing system,
' ventilator or ERV kit and adds to caller-owned counters. These are the total control boards, old
' outdoor masters, old indoor/heat-exchanger boards and old heat exchangers. Equipment counts as
' old wherever its AgeNumber is non-zero.
Imports VALVIRIO.Util.Common
Imports Belnedex.cCommon


Partial Public Class TubingSystemErrorCheck



    ''' <summary>確認接續的中央遙控(室內機主機or室內機本體)是否超過數量</summary>
    Private Sub checkRelayIfConnectCount(ByVal thumbnailImageGroups As ThumbnailImageGroups, ByVal centralControllerImages As CentralControllerImages)
        ' Maps each RS485 setting value to how many entries carry it. For example, values {2, 2,
        ' 2, 1} give {2: 3, 1: 1}.
        Dim dic As New Dictionary(Of Integer, Integer)
        For Each rs485set As KeyValuePair(Of Integer, Integer) In centralControllerImages.JoinRs485Setting
            If dic.ContainsKey(rs485set.Value) = False Then
                dic.Add(rs485set.Value, 0)
            End If
            dic(rs485set.Value) += 1
        Next

        ' Each distinct value's count is checked against the controllers whose own setting is one
        ' lower. With {2: 3, 1: 1}, a controller set to 1 is judged against a count of 3, and one
        ' set to 0 against a count of 1.
        For Each dicv As KeyValuePair(Of Integer, Integer) In dic
            For Each result In centralControllerImages.JoinRs485Setting.Where(Function(r) r.Value = dicv.Key - 1)
                Dim rsKey As Integer = result.Key
                Dim cenerImg = centralControllerImages.SearchControllerKey(rsKey)
                ' Only children of the matched controller are checked. A controller with no child
                ' keys produces no error.
                If cenerImg.ChildKeys.Count > 0 Then
                    For cir = 0 To cenerImg.ChildKeys.Count - 1
                        Dim childCenterImg = centralControllerImages.SearchControllerKey(cenerImg.ChildKeys(cir))
                        ' The relay interface limit is only enforced for touch-screen or old
                        ' BacNet children. Other child types are skipped.
                        If childCenterImg.IsTouchScreen OrElse childCenterImg.IsOldBacNet Then
                            Dim relaylimited = GetCentralControllerLimitedValue(CheckParamType.RelayIFMax, childCenterImg, Nothing, False)
                            ' The error fires only when the count is strictly greater than the
                            ' limit. A limit of 3 with exactly 3 entries passes.
                            If relaylimited < dicv.Value Then
                                outputCentralControlErrorListMessage(CentralControlErrorListMessage.RelayInterface, childCenterImg, CentralControl.SearchTubingSystemList(childCenterImg.GroupKey), childCenterImg.Master.ModelNumber, relaylimited)
                                ' Marking the child as in error comes after the message is output.
                                ' A child reached through several matching settings can be
                                ' reported more than once.
                                childCenterImg.IsError = True
                            End If
                        End If
                    Next
                End If
            Next
        Next
    End Sub


    ''' <summary>供檢查IDU一次冷媒管有幾個HeatEx</summary>
    ''' <param name="srcTSKey">TubingSystem Key</param>
    Private Sub GetIDuHexCount(ByVal srcTSKey As Object,
                               ByRef totaliuCounts As Integer, ByRef oldOuCount As Integer, ByRef oldIu_HexCount As Integer, ByRef oldHexCount As Integer)
        ' The counters are ByRef and are only ever incremented, never reset. The caller must zero
        ' them before accumulating across several keys.
        Dim tmpTSKey As Integer = -1
        Dim targetTS As TubingSystem = Nothing

        ' A key that parses as an integer is treated as a tubing system key. Otherwise the "HE"
        ' (ventilator) and "EK" (ERV kit) prefixes are tried. Any other key changes no counter.
        If Integer.TryParse(srcTSKey, tmpTSKey) Then
            targetTS = _tubingSystem
            ' The current system is used when the key matches it. Otherwise the system is looked
            ' up in the owner collection. An unknown key leaves targetTS Nothing, so nothing is
            ' counted.
            If tmpTSKey <> _tubingSystem.Key Then
                If _tubingSystem.OwnerCollection.Contains(tmpTSKey) Then
                    targetTS = _tubingSystem.OwnerCollection.Item(tmpTSKey)
                Else
                    targetTS = Nothing
                End If
            End If
            If targetTS IsNot Nothing Then
                ' The total takes ControlBoardCount(True), while the old counts below take
                ' ControlBoardCount(False). The two may therefore differ for the same system.
                totaliuCounts += targetTS.ControlBoardCount _
                    (True)
                '確認OU是不是舊世代的
                Dim ou As FixedOutdoorUnit = targetTS.GetSystemOuMaster()
                Dim oldOu As Boolean = False
                If ou IsNot Nothing Then
                    ' An outdoor master with a non-zero AgeNumber makes the whole system count as
                    ' old. It bumps oldOuCount once per system.
                    If ou.AgeNumber <> 0 Then
                        oldOuCount += 1
                        oldOu = True
                    End If
                End If
                '============
                If targetTS.IsLC Then
                    ' An LC system adds exactly one to the old count, whatever its board count,
                    ' and skips all the other checks.
                    oldIu_HexCount += 1
                ElseIf oldOu Then
                    oldIu_HexCount += targetTS.ControlBoardCount _
                        (False)
                ElseIf targetTS.IndoorUnits.Any(Function(iu) iu.GroupControl = GroupControlStats.None) Then
                    ' A single indoor unit without group control is enough to count every board of
                    ' the system as old.
                    oldIu_HexCount += targetTS.ControlBoardCount _
                        (False)
                Else
                    ' Otherwise the system counts as old only if the group of some grouped indoor
                    ' unit holds an old ventilator, ERV kit, outdoor master, indoor unit or controller.
                    Dim nOld As Boolean = False
                    '確認週邊有沒有新設備
                    For Each idu As IndoorUnit In targetTS.IndoorUnits
                        ' Only grouped indoor units are examined here. Their group name is the key
                        ' for fetching the group's ventilators, ERV kits and indoor units.
                        If idu.GroupControl <> GroupControlStats.None Then
                            Dim vtKey As String = idu.GroupName
                            ' A ventilator is old if its master, any remote controller or its
                            ' schedule timer has a non-zero AgeNumber.
                            Dim vents As List(Of Ventilator) = _tubingSystem.Document.IndoorUnitGroups.GetVentilatorList(vtKey, targetTS.Key)
                            If vents.Any(Function(vent) (vent.Master IsNot Nothing AndAlso vent.Master.AgeNumber <> 0) OrElse
                                    vent.RemoteControllers.Any(Function(rc) rc.AgeNumber <> 0) OrElse
                                    (vent.ScheduleTimer IsNot Nothing AndAlso vent.ScheduleTimer.AgeNumber <> 0)) Then
                                nOld = True
                                Exit For
                            End If

                            Dim ervs As List(Of ERVKit) = _tubingSystem.Document.IndoorUnitGroups.GetERVKitList(vtKey, targetTS.Key)
                            If ervs.Any(Function(erv) (erv.Master IsNot Nothing AndAlso erv.Master.AgeNumber <> 0) OrElse
                                    erv.RemoteControllers.Any(Function(rc) rc.AgeNumber <> 0) OrElse
                                    (erv.ScheduleTimer IsNot Nothing AndAlso erv.ScheduleTimer.AgeNumber <> 0)) Then
                                nOld = True
                                Exit For
                            Else
                                ' The group's indoor units are checked only when no old ERV kit
                                ' was found. Each one can make the group old through its own
                                ' system's outdoor master, its master, a remote controller, a
                                ' schedule timer or a wireless sender.
                                Dim alliu As List(Of IndoorUnit) = _tubingSystem.Document.IndoorUnitGroups.GetIndoorUnitList(vtKey, targetTS.Key)
                                If alliu.Any Then
                                    For Each ru In alliu
                                        If ru.TubingSystem IsNot Nothing AndAlso ru.TubingSystem.GetSystemOuMaster IsNot Nothing AndAlso ru.TubingSystem.GetSystemOuMaster.AgeNumber <> 0 Then
                                            nOld = True
                                            Exit For
                                        ElseIf ru.Master(False) IsNot Nothing AndAlso ru.Master(False).AgeNumber <> 0 Then
                                            nOld = True
                                            Exit For
                                        ElseIf ru.RemoteControllers.Any(Function(rc) rc.AgeNumber <> 0) OrElse
                                            (ru.ScheduleTimer IsNot Nothing AndAlso ru.ScheduleTimer.AgeNumber <> 0) OrElse
                                            (ru.WirelessSender IsNot Nothing AndAlso ru.WirelessSender.AgeNumber <> 0) Then
                                            nOld = True
                                            Exit For
                                        End If
                                        If nOld Then
                                            Exit For
                                        End If
                                    Next
                                End If
                            End If
                        End If
                        ' The first old device found stops the scan over the remaining indoor
                        ' units.
                        If nOld Then
                            Exit For 'For Each idu As IndoorUnit In targetTS.IndoorUnits
                        End If
                    Next

                    ' When any grouped device is old, all boards of the system are added to the
                    ' old count. Otherwise nothing is added.
                    If nOld Then
                        oldIu_HexCount += targetTS.ControlBoardCount _
                            (False)
                    End If
                End If
            End If
        ElseIf CStr(srcTSKey).StartsWith("HE") Then
            ' Ventilators live in the owner collection entry named "Ventilators". The numeric part
            ' of the key, such as 12 from "HE12", indexes that collection.
            Dim vent As Ventilator = Nothing
            If _tubingSystem.OwnerCollection.ItemOfText("Ventilators") Is Nothing = False Then
                Dim srcTS As TubingSystem = _tubingSystem.OwnerCollection.ItemOfText("Ventilators")
                Dim intHEKey As Integer = 0
                If Integer.TryParse(CStr(srcTSKey).Replace("HE", ""), intHEKey) Then
                    If srcTS.Ventilators.Contains(intHEKey) Then
                        vent = srcTS.Ventilators.Item(intHEKey)
                    End If
                End If
            End If

            Dim OldVent As Boolean = False
            ' A key that cannot be resolved leaves vent Nothing. It is then counted as not old.
            If vent IsNot Nothing Then
                If vent.Master IsNot Nothing AndAlso
                    vent.Master.AgeNumber <> 0 Then
                    OldVent = True
                ElseIf vent.RemoteControllers.Any(Function(rc) rc.AgeNumber <> 0) OrElse
                    (vent.ScheduleTimer IsNot Nothing AndAlso vent.ScheduleTimer.AgeNumber <> 0) Then
                    OldVent = True
                End If
            End If

            '累計舊世代
            If OldVent Then
                ' An old ventilator counts once in both the heat-exchanger and the combined old
                ' counters.
                oldHexCount += 1
                oldIu_HexCount += 1
            End If
            ' The total is incremented even when the ventilator was not found.
            totaliuCounts += 1
        ElseIf CStr(srcTSKey).StartsWith("EK") Then
            ' This mirrors the ventilator branch, using the "ERV" collection entry and the ERVKits
            ' keyed by the digits after "EK".
            Dim erv As ERVKit = Nothing
            If _tubingSystem.OwnerCollection.ItemOfText("ERV") Is Nothing = False Then
                Dim srcTS As TubingSystem = _tubingSystem.OwnerCollection.ItemOfText("ERV")
                Dim intEKKey As Integer = 0
                If Integer.TryParse(CStr(srcTSKey).Replace("EK", ""), intEKKey) Then
                    If srcTS.ERVKits.Contains(intEKKey) Then
                        erv = srcTS.ERVKits.Item(intEKKey)
                    End If
                End If
            End If

            Dim OldErv As Boolean = False
            If erv IsNot Nothing Then
                If erv.Master IsNot Nothing AndAlso
                    erv.Master.AgeNumber <> 0 Then
                    OldErv = True
                ElseIf erv.RemoteControllers.Any(Function(rc) rc.AgeNumber <> 0) OrElse
                    (erv.ScheduleTimer IsNot Nothing AndAlso erv.ScheduleTimer.AgeNumber <> 0) Then
                    OldErv = True
                End If
            End If

            '累計舊世代
            If OldErv Then
                oldHexCount += 1
                oldIu_HexCount += 1
            End If
            ' As with ventilators, an unresolved ERV kit still adds one to the total.
            totaliuCounts += 1
        End If
    End Sub

End Class
