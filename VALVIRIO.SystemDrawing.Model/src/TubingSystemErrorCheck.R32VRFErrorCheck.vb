' Runs the R32 refrigerant checks for a VRF tubing system and records each problem it finds as an
' entry in _tubingSystem.ErrorLists. ErrorCheck_R32VRF is the entry point: it clears two flags on
' each room, sends the Japanese build region to ErrCheck_R32VRF_JP, and otherwise, for an R32 VRF
' system, runs the room, remote-controller, flow-selector and category-specific checks in turn.
' R32VRF_RoomCheck refreshes each room's R32 data before R32VRF_IDUCheck sorts indoor units by
' their room's graph area. Each check builds a list of offending objects and adds one error per
' list, with the first object as the target and often a count in the text. The shared _descStr and
' _advStr fields are overwritten by each check and hold only the last message.
Imports ProcessCalculationUtility
Imports System.Drawing.Drawing2D
Imports Belnedex.DrawingObjects
Imports Belnedex.CadDrawing
Imports Belnedex.ExBook.EC

Imports C1.Win.C1Command
Imports C1.Win.C1FlexGrid
Imports Belnedex.Win.Drawing
Imports ST.Common
Imports VALVIRIO.CRC.Model

Partial Public Class TubingSystemErrorCheck

    Private Sub ErrorCheck_R32VRF()

        ' These flags are reset for every region before the dispatch below, so both the Japanese
        ' path and the general path start from cleared values.
        For Each rm As Room In _tubingSystem.Rooms
            rm.FsSvLengthError = False
            rm.FsSvErrorArea = 0
        Next
        ' The Japanese region has its own rule set and returns here, so none of the checks below
        ' run for it, whatever its refrigerant or system type.
        If GetBuildRegionKey() = FirstRegionKeys.Japanese Then
            ErrCheck_R32VRF_JP()
            Return
        End If


        ' Every remaining check runs only when the system is VRF, has a system division and that
        ' division's refrigerant is R32. Otherwise the method does nothing beyond the room reset.
        If _tubingSystem.IsVRF _
            AndAlso Not _tubingSystem.SystemDivision Is Nothing _
            AndAlso _tubingSystem.SystemDivision.RefrigerantType = RefrigerantTypeKeys.R32 Then

            R32VRF_RoomCheck()

            R32VRF_RemoteCheck()


            ' Collects multi flow selectors of series 1 or 5 that have an inlet but no connected
            ' outlet. One critical error covers all of them.
            Dim relatedFSList As New List(Of FlowSelector)

            For Each fs As FlowSelector In _tubingSystem.FlowSelectors
                If fs.Master Is Nothing OrElse fs.Master.IsMulti = False Then

                    Continue For

                End If

                ' Only series keys 1 and 5 are checked. Any other series is skipped even when its
                ' master is multi.
                If fs.Master.SeriesKey <> 1 _
                    AndAlso fs.Master.SeriesKey <> 5 Then

                    Continue For

                End If

                ' A selector with nothing on its inlet is not reported, even if its outlet is
                ' empty too.
                If fs.InItems.Count = 0 Then
                    Continue For
                End If

                ' A selector with an inlet but no outlet items at all is reported straight away,
                ' without needing a shape.
                If fs.OutItems.Count = 0 Then
                    relatedFSList.Add(fs)
                    Continue For
                End If

                ' Without a shape there is no outlet point to test, so the selector is skipped
                ' rather than reported.
                If fs.Shape Is Nothing Then
                    Continue For
                End If
                ' The location of function point 2 on the shape is the point tested. The selector
                ' counts as connected only if an outgoing tube touches that exact point, so a
                ' non-Tube outgoing item, or a tube joined elsewhere on the shape, does not count.
                Dim outSvPoint As SdoPoint = DirectCast(fs.Shape, SdoShape).FunctionPoints(2).Location
                Dim related As Boolean = False

                For Each item As Object In fs.OutItems
                    Dim tube As Tube = TryCast(item, Tube)

                    If tube Is Nothing Then
                        Continue For
                    End If

                    If tube.CheckConnection(outSvPoint) Then
                        related = True
                        Exit For
                    End If

                Next

                If related = False Then
                    relatedFSList.Add(fs)
                End If

            Next

            ' The error has no target object, so it applies to the whole system rather than to one
            ' selector.
            If relatedFSList.Any Then
                _descStr = _langUty.GetString("D0063M0030")
                Dim eli01 As ErrorListItem = _tubingSystem.ErrorLists.Add(ErrorListTypeKeys.SystemError, _descStr, ErrorLevelKeys.Critical, Nothing)
                _advStr = _langUty.GetString("D0063M0430")

                eli01.SubMessage = _advStr
            End If

            ' SMMS_P and SMMS_S get the main pipe minimum length check and MiNi_SMMS_R32 gets the
            ' side-blow shut-off valve check. Other categories get neither.
            If Not _tubingSystem.SystemDivision Is Nothing Then
                Select Case _tubingSystem.SystemDivision.SystemCategoryKey
                    Case SystemTypeKeys.SMMS_P,
                         SystemTypeKeys.SMMS_S
                        CheckMainPipeMinimumLength()
                    Case SystemTypeKeys.MiNi_SMMS_R32
                        ShutoffValve_onSideBlow()
                    Case Else

                End Select
            End If

            ' These checks run for every system category, after the room and remote checks above.
            CheckFsSv_DownLength()

            ShutoffValve_IuCount()

            ChkCRCWarning()
            ChkFsSVRooms()
            ChkPMVRooms()
            ChkLeakDetectorIFRooms()


            ' The density limit applies only under EN378, plain or toxicity variant, when the
            ' additional charge reaches 6 kg. The charge is first converted from the base unit to
            ' kg for the region, so 6.0 kg sets bRet and 5.99 kg does not.
            Dim bRet As Boolean = False
            If _tubingSystem.LegislCompEN378 OrElse _tubingSystem.LegislCompEN378_Tox Then
                Dim charge As Decimal = CDec(_tubingSystem.AdditionalChargeAmount(True))
                charge = ConvertValue.BaseUnitToUnit(_tubingSystem.Document.AppConfig.FirstRegiron, charge, PhysicalUnit.kg)
                If charge >= 6 Then
                    bRet = True
                End If
            End If

            If bRet Then
                ChkR32LimitDensity()
            Else
                Dim findItem As New SystemCheckList.CheckItem
                ' Below the threshold, any earlier result with item key 1038 is removed from
                ' _results by its limit item's order, so an old density result does not stay after
                ' the charge drops.
                If _results.GetItemByItemKey(1038, findItem) Then
                    _results.Remove(findItem.LimitItem.Order)
                End If
            End If


        End If

    End Sub
    Private Sub ErrCheck_R32VRF_JP()
        ' Only R32 VRF systems are checked here. The test uses isR32VRF rather than the division
        ' lookup used by the general path.
        If _tubingSystem.isR32VRF Then
            ' areaBList and areaDList map each affected room to one of its indoor units, which
            ' becomes the error's target. iuList01 collects indoor units for the alarm check.
            Dim areaBList As New Dictionary(Of Room, IndoorUnit)
            Dim areaSV As New Dictionary(Of Room, ShutoffValve)
            Dim areaDList As New Dictionary(Of Room, IndoorUnit)
            Dim iuList01 As New List(Of IndoorUnit)
            For Each rm As Room In _tubingSystem.Rooms
                ' Calc_Room is called for each room before its AreaState is read, so the case
                ' chosen below follows the values left by that call.
                rm.R32InformationJP.Calc_Room(rm, _tubingSystem, Nothing)
                ' Indoor units are matched to the room with Equals, not by key.
                Dim fiuList = _tubingSystem.IndoorUnits.Where(Function(iu) iu.Room IsNot Nothing AndAlso iu.Room.Equals(rm))
                Select Case rm.R32InformationJP.AreaState
                    Case R32GraphAreas.AreaB
                        ' An Area B room without ventilation is reported through its first unit
                        ' that has no upstream shut-off valve. Exit For keeps this to one entry
                        ' per room, and a room whose units all have such a valve is not reported.
                        If fiuList.Any AndAlso rm.Ventilation = False Then
                            For Each iu As IndoorUnit In fiuList
                                If _tubingSystem.Connection.FindUpperShutoffValve(iu, Nothing) Is Nothing Then
                                    areaBList.Add(rm, iu)
                                    Exit For
                                End If
                            Next
                        End If
                        ' Every non-follower unit in an Area B room is listed when its first
                        ' remote controller lacks Include_Alarm, or when it has no remote
                        ' controller at all. Follower units are left out, and only the first
                        ' controller is checked.
                        For Each iu As IndoorUnit In fiuList
                            If iu.GroupControl <> GroupControlStats.Follwer Then
                                If iu.RemoteControllers.Any Then
                                    If iu.RemoteControllers.First.Include_Alarm = False Then
                                        iuList01.Add(iu)
                                    End If
                                Else
                                    iuList01.Add(iu)
                                End If
                            End If

                        Next

                    ' Any Area D room with indoor units is reported, with its first unit as the
                    ' target.
                    Case R32GraphAreas.AreaD
                        If fiuList.Any Then
                            areaDList.Add(rm, fiuList.FirstOrDefault)
                        End If

                End Select
            Next
            If areaBList.Any Then
                Dim errText0499 As String = _langUty.GetString("D0063M0499")
                Dim eli As ErrorListItem = _tubingSystem.ErrorLists.Add(ErrorListTypeKeys.SystemError, errText0499, ErrorLevelKeys.Critical, areaBList.Values.First)

                ' The room name text joins the room objects themselves, so its content depends on
                ' how Room converts to a string.
                Dim roomName As String = String.Join(", ", areaBList.Keys)
                Dim errText0500 As String = _langUty.GetString("D0063M0500")
                eli.SubMessage = ReplaceErrorText(errText0500, roomName, "", "")
            End If

            If iuList01.Any Then
                Dim errText0502 As String = _langUty.GetString("D0063M0502")
                Dim eli02 As ErrorListItem = _tubingSystem.ErrorLists.Add(ErrorListTypeKeys.SystemError, errText0502, ErrorLevelKeys.Critical, iuList01.First)
                Dim sv As String = _langUty.GetString("D0063M0503")
                eli02.SubMessage = sv
            End If


            ' Area D uses the same main message as Area B but a different sub-message, so the two
            ' appear as separate entries.
            If areaDList.Any Then
                Dim errText0499 As String = _langUty.GetString("D0063M0499")
                Dim eli As ErrorListItem = _tubingSystem.ErrorLists.Add(ErrorListTypeKeys.SystemError, errText0499, ErrorLevelKeys.Critical, areaDList.Values.First)
                Dim roomName As String = String.Join(", ", areaDList.Keys)
                Dim errText0501 As String = _langUty.GetString("D0063M0501")
                eli.SubMessage = ReplaceErrorText(errText0501, roomName, "", "")
            End If

            ' These further Japanese checks run after the room loop, whether or not any error was
            ' added above.
            CalcR32Refrigerant_JP.Calc_SV(_tubingSystem)
            CalcR32Refrigerant_JP.UgFloorCheck(_tubingSystem)
            CalcR32Refrigerant_JP.CheckOutdoorPosition(_tubingSystem)

        End If

    End Sub

    ''' <summary>
    ''' 3.Room area,volume,floor.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub R32VRF_RoomCheck()
        ' With no rooms at all, only the missing-room error in the Else branch is raised and none
        ' of the unit checks run.
        If _tubingSystem.Rooms.Any Then
            For Each room As Room In _tubingSystem.Rooms
                ' Each room is refreshed before any room value is read, so the area and volume
                ' test and R32VRF_IDUCheck see the values RefreshR32Info leaves on each room.
                room.RefreshR32Info(_tubingSystem, False, Nothing)
            Next

            '4.Room must input area and volume.
            If _tubingSystem.Rooms.Where(Function(rm As Room) rm.Area = 0 _
                                             OrElse rm.Volume = 0).Any Then
                ' One error covers every room with zero area or zero volume.
                _descStr = _langUty.GetString("D0063M0415")
                Dim eli04 As ErrorListItem = _tubingSystem.ErrorLists.Add(ErrorListTypeKeys.SystemError, _descStr, ErrorLevelKeys.Critical, Nothing)
                _advStr = _langUty.GetString("D0063M0498")
                eli04.SubMessage = _advStr

            End If


            'Open connected indoor units or no indoor units.
            'to check area and volumne.
            R32VRF_IDUCheck()
            ' Rooms that have no indoor unit and do not serve as a pipeline room produce one error
            ' for the whole system.
            If _tubingSystem.Rooms.Where(AddressOf RoomNoGround_OR_Pipeline).Any Then
                _descStr = _langUty.GetString("D0063M0419")
                Dim eli As ErrorListItem = _tubingSystem.ErrorLists.Add(ErrorListTypeKeys.SystemError, _descStr, ErrorLevelKeys.Critical, Nothing)
                _advStr = _langUty.GetString("D0063M0420")
                eli.SubMessage = _advStr
            End If
        Else
            _descStr = _langUty.GetString("D0063M0415")
            Dim eli04 As ErrorListItem = _tubingSystem.ErrorLists.Add(ErrorListTypeKeys.SystemError, _descStr, ErrorLevelKeys.Critical, Nothing)
            _advStr = _langUty.GetString("D0063M0416")
            eli04.SubMessage = _advStr
        End If
    End Sub

    ''' <summary>
    ''' True for a room with no indoor unit that is not a pipeline room either (no flow selector,
    ''' shut-off valve, PMV or leak detector interface in it).
    ''' </summary>
    Private Function RoomNoGround_OR_Pipeline(ByVal rm As Room) As Boolean
        ' Indoor units are matched to the room by Key here, not with Equals.
        Return Not _tubingSystem.IndoorUnits.Any(Function(iu) iu.Room IsNot Nothing AndAlso iu.Room.Key = rm.Key) AndAlso Not rm(_tubingSystem)
    End Function

    Private Sub R32VRF_IDUCheck()
        ' Units not assigned to any room are reported once, with their count in the text and the
        ' first unit as the target.
        Dim iuList01 = _tubingSystem.IndoorUnits.Where(Function(iu As IndoorUnit) iu.Room Is Nothing)
        If iuList01.Any Then
            _descStr = _langUty.GetString("D0063M0415") & " (x" & iuList01.Count.ToString & ")"
            Dim eli01 As ErrorListItem = _tubingSystem.ErrorLists.Add(ErrorListTypeKeys.SystemError, _descStr, ErrorLevelKeys.Critical, iuList01.First)
            _advStr = _langUty.GetString("D0063M0418")
            eli01.SubMessage = _advStr

        End If

        '7.room must have at least one iu,and must connect show off valve.
        ' or ,room must connectionFsUnit.
        Dim areaBrooms As New List(Of IndoorUnit)
        ' areaBrooms gathers units that need the leak detector check. areaRooms holds units that
        ' need an upstream flow selector or shut-off valve but have neither. areaFS holds
        ' selectors or valves with no options. areaB_IUnotLowest holds units that fail the EN378
        ' leak detector kit check.
        Dim areaRooms As New List(Of IndoorUnit)
        Dim areaFS As New List(Of Object)
        Dim areaB_IUnotLowest As New List(Of IndoorUnit)
        ' rmList1 (Area B rooms) and rmList2 (Area C rooms) start True for each room. An entry
        ' flips to False once any unit in that room lacks both upstream devices, and it never
        ' turns back to True.
        Dim rmList1 As New Dictionary(Of Room, Boolean)
        Dim rmList2 As New Dictionary(Of Room, Boolean)

        For Each iu In _tubingSystem.IndoorUnits
            If iu.Room IsNot Nothing Then

                Dim bRet As Boolean = False
                Dim bRet2 As Boolean = False
                ' bRet marks a unit for the leak detector check and bRet2 marks it for the
                ' upstream device check. Area B always sets bRet, and sets bRet2 only when the
                ' room is lowest-checked or move-restricted. Area C sets both only when the room
                ' is not lowest-checked. Area A sets neither.
                Select Case iu.Room.R32Information.GraphArea
                    Case R32GraphAreas.AreaB
                        If iu.Room.LowestCheck _
                            OrElse iu.Room.MoveRestricted Then

                            bRet = True
                            bRet2 = True
                            ' Under EN378 the upstream device check is waived when the additional
                            ' charge is at or below the room's AreaLimit_QLMV. Unlike the 6 kg
                            ' threshold in ErrorCheck_R32VRF, this charge is compared without unit
                            ' conversion.
                            If (_tubingSystem.LegislCompEN378 OrElse _tubingSystem.LegislCompEN378_Tox) _
                                AndAlso (CDec(_tubingSystem.AdditionalChargeAmount(True)) <= iu.Room.R32Information.AreaLimit_QLMV) Then
                                bRet2 = False
                            End If

                        Else
                            bRet = True

                        End If
                        ' Every Area B room with a unit is entered here, even if no unit in it
                        ' later needs an upstream device. Such a room stays True and is never
                        ' listed.
                        If rmList1.ContainsKey(iu.Room) = False Then
                            rmList1.Add(iu.Room, True)
                        End If

                    Case R32GraphAreas.AreaC

                        If iu.Room.LowestCheck = False Then
                            bRet = True
                            bRet2 = True
                            If rmList2.ContainsKey(iu.Room) = False Then
                                rmList2.Add(iu.Room, True)
                            End If
                        End If

                    Case R32GraphAreas.AreaA

                End Select

                If bRet = True Then
                    areaBrooms.Add(iu)
                End If

                If bRet2 = True Then
                    Dim fs As FlowSelector = _tubingSystem.Connection.FindUpperFSUnit(iu, Nothing)
                    Dim sv As ShutoffValve = _tubingSystem.Connection.FindUpperShutoffValve(iu, Nothing)
                    '检查Room是否连接到了Header Pipe
                    If fs Is Nothing AndAlso sv Is Nothing Then
                        ' With neither device upstream, the unit is listed and its room is marked
                        ' False in whichever room map holds it.
                        areaRooms.Add(iu)
                        If rmList1.ContainsKey(iu.Room) Then
                            rmList1(iu.Room) = False
                        End If
                        If rmList2.ContainsKey(iu.Room) Then
                            rmList2(iu.Room) = False
                        End If
                    End If

                    'Room连接的Header Pipe是否有Connect，就是水表是否正确的选中了管路。
                    If Not fs Is Nothing AndAlso fs.Options.Count = 0 Then
                        ' Duplicates are skipped, so a selector shared by several units is counted
                        ' once.
                        If Not areaFS.Contains(fs) Then
                            areaFS.Add(fs)
                        End If
                    ElseIf Not sv Is Nothing AndAlso sv.Options.Count = 0 AndAlso Not areaFS.Contains(sv) Then
                        ' This branch is reached only when the flow selector is missing or has
                        ' options. A shut-off valve with no options is then listed once.
                        areaFS.Add(sv)
                    End If
                End If
            End If

            ' This check runs for every unit, including units with no room, and sits outside the
            ' room check above. A unit with a leak detector in a room that needs EN378 safety is
            ' listed if it lacks either the leak detector interface or the battery kit.
            If _tubingSystem.NeedCheckEN378Safety(iu.Room) AndAlso iu.HasLeakDetector Then
                If Not iu.HasLeakDetectorInterface OrElse Not iu.HasBatteryKit Then
                    areaB_IUnotLowest.Add(iu)
                End If
            End If

        Next iu

        If areaBrooms.Any Then

            ' areaB_IUnoFs holds units with neither the RoomWithin710mofLD flag nor a leak
            ' detector accessory. leakDcGroupBox groups group-controlled units by name. groupNames
            ' holds groups with more than one leak detector.
            Dim areaB_IUnoFs As New List(Of IndoorUnit)
            Dim leakDcGroupBox As New Dictionary(Of String, List(Of IndoorUnit))
            Dim groupNames As New List(Of String)

            For Each iu As IndoorUnit In areaBrooms
                If iu.GroupControl = False Then
                    If iu.RoomWithin710mofLD = False _
                    AndAlso iu.Accessories.Where(Function(ac) ac.IsLeakDetector).Any = False Then
                        areaB_IUnoFs.Add(iu)
                    End If
                Else


                    ' Group-controlled units with an empty group name are skipped entirely, so
                    ' they are neither grouped nor listed.
                    If iu.GroupName.Length > 0 Then
                        If leakDcGroupBox.ContainsKey(iu.GroupName) = False Then
                            leakDcGroupBox.Add(iu.GroupName, New List(Of IndoorUnit))
                        End If
                        leakDcGroupBox(iu.GroupName).Add(iu)

                        ' Each group member is also checked on its own, so a member without
                        ' detector coverage is listed even if another member of its group has a
                        ' detector.
                        If iu.RoomWithin710mofLD = False _
                        AndAlso iu.Accessories.Where(Function(ac) ac.IsLeakDetector).Any = False Then
                            If areaB_IUnoFs.Contains(iu) = False Then
                                areaB_IUnoFs.Add(iu)

                            End If
                        End If
                    End If

                End If

            Next
            ' For each group, the code counts units flagged RoomWithin710mofLD and leak detector
            ' accessories. For example, a group G with two units holding one detector each gives
            ' acCount 2, so G goes into groupNames. With one detector between the two units,
            ' acCount is 1 and no group error is raised.
            For Each st As String In leakDcGroupBox.Keys
                Dim gp As List(Of IndoorUnit) = leakDcGroupBox(st)
                Dim rooms As New List(Of Room)
                If gp.Any Then

                    Dim rmDicCount As Integer = 0
                    Dim acCount As Integer = 0
                    For Each iu As IndoorUnit In gp
                        If iu.RoomWithin710mofLD Then
                            rmDicCount += 1

                            If iu.RoomName.Length > 0 Then
                                If rooms.Contains(iu.Room) = False Then
                                    rooms.Add(iu.Room)
                                End If
                            End If

                        End If

                        Dim accessories = iu.Accessories.Where(Function(ac) ac.IsLeakDetector)
                        If accessories.Any Then
                            acCount += accessories.Count
                            If iu.RoomName.Length > 0 Then
                                If rooms.Contains(iu.Room) = False Then
                                    rooms.Add(iu.Room)
                                End If
                            End If

                        End If

                    Next

                    ' A group with no coverage at all adds its first unit, unless the individual
                    ' check above already listed it.
                    If rmDicCount = 0 AndAlso acCount = 0 Then
                        If areaB_IUnoFs.Contains(gp.First) = False Then
                            areaB_IUnoFs.Add(gp.First)
                        End If

                    ElseIf acCount > 1 Then
                        If groupNames.Contains(st) = False Then

                            groupNames.Add(st)

                        End If
                    End If

                End If

            Next
            '2.Only one A/B area indoor unit group can connect one leak detector.
            If groupNames.Any Then
                ' All offending groups are collected, but only the first one is targeted, through
                ' its header unit.
                Dim grpheader = _tubingSystem.Document.IndoorUnitGroups.GetHeaderUnit(groupNames.First, -1)
                _descStr = _langUty.GetString("D0063M0440")
                Dim eli02 As ErrorListItem = _tubingSystem.ErrorLists.Add(ErrorListTypeKeys.SystemError, _descStr, ErrorLevelKeys.Critical, grpheader)
                _advStr = _langUty.GetString("D0063M0441")
                eli02.SubMessage = _advStr
            End If


            If areaB_IUnoFs.Any Then
                ' The count is of units, and the first unit becomes the error target.
                _descStr = _langUty.GetString("D0063M0425") & " (x" & areaB_IUnoFs.Count.ToString & ")"
                Dim eli01 As ErrorListItem = _tubingSystem.ErrorLists.Add(ErrorListTypeKeys.SystemError, _descStr, ErrorLevelKeys.Critical, areaB_IUnoFs.First)
                _advStr = ""
                eli01.SubMessage = _advStr

            End If
        End If

        ' areaRooms counts units, not rooms, so a room with two such units adds 2 to the count.
        If areaRooms.Any Then
            _descStr = _langUty.GetString("D0063M0426") & " (x" & areaRooms.Count.ToString & ")"
            Dim eli02 As ErrorListItem = _tubingSystem.ErrorLists.Add(ErrorListTypeKeys.SystemError, _descStr, ErrorLevelKeys.Critical, areaRooms.First)
            _advStr = ""
            eli02.SubMessage = _advStr
        End If
        If areaFS.Any Then
            _descStr = _langUty.GetString("D0063M0436") & " (x" & areaFS.Count.ToString & ")"
            Dim eli01 As ErrorListItem = _tubingSystem.ErrorLists.Add(ErrorListTypeKeys.SystemError, _descStr, ErrorLevelKeys.Critical, areaFS.First)
            _advStr = _langUty.GetString("D0063M0437")
            eli01.SubMessage = _advStr
        End If

        If areaB_IUnotLowest.Any Then
            _descStr = _langUty.GetString("D0063M0478") & " (x" & areaB_IUnotLowest.Count.ToString & ")"
            Dim eli01 As ErrorListItem = _tubingSystem.ErrorLists.Add(ErrorListTypeKeys.SystemError, _descStr, ErrorLevelKeys.Critical, areaB_IUnotLowest.First)
            _advStr = _langUty.GetString("D0063M0479")
            eli01.SubMessage = _advStr

        End If

        ' These are alerts, not critical errors. The names of rooms marked False are joined with
        ' ", " and formatted into the sub-message, so rooms Kitchen and Hall give "Kitchen, Hall".
        If rmList1.Where(Function(kv) Not kv.Value).Any Then
            Dim rmName As String = ""
            For Each vv In rmList1.Where(Function(kv) Not kv.Value)
                If rmName.Length > 0 Then
                    rmName &= ", "
                End If
                rmName &= vv.Key.RoomName
            Next

            _descStr = _langUty.GetString("D0063M0421")
            Dim eli01 As ErrorListItem = _tubingSystem.ErrorLists.Add(ErrorListTypeKeys.SystemError, _descStr, ErrorLevelKeys.Alert, Nothing)
            _advStr = String.Format(_langUty.GetString("D0063M0422"), rmName)
            eli01.SubMessage = _advStr

        End If
        ' This raises the same kind of alert for Area C rooms, with its own messages.
        If rmList2.Where(Function(kv) Not kv.Value).Any Then
            Dim rmName As String = ""
            For Each vv In rmList2.Where(Function(kv) Not kv.Value)
                If rmName.Length > 0 Then
                    rmName &= ", "
                End If
                rmName &= vv.Key.RoomName
            Next

            _descStr = _langUty.GetString("D0063M0423")
            Dim eli01 As ErrorListItem = _tubingSystem.ErrorLists.Add(ErrorListTypeKeys.SystemError, _descStr, ErrorLevelKeys.Alert, Nothing)
            _advStr = String.Format(_langUty.GetString("D0063M0424"), rmName)
            eli01.SubMessage = _advStr

        End If

    End Sub

    Private Sub R32VRF_RemoteCheck()
        ' 每套系统只有一个远程控制器可安装
        Dim leakDetectRemoteIu As IndoorUnit = Nothing
        ' This finds only the first unit that is not group-controlled, has a leak detector and has
        ' exactly two remote controllers. One error is raised for that unit, and any further such
        ' units are not reported.
        For Each iu As IndoorUnit In _tubingSystem.IndoorUnits
            If iu.GroupControl Then
                Continue For
            End If
            If iu.HasLeakDetector = False Then
                Continue For
            End If

            If iu.RemoteControllers.Count <> 2 Then
                Continue For
            End If

            leakDetectRemoteIu = iu
            Exit For
        Next
        If leakDetectRemoteIu IsNot Nothing Then
            ' Messages here come from the ResourceUtility instance rather than _langUty. The local
            ' variables leave the shared _descStr and _advStr untouched.
            Dim errorDescription As String = MultiLanguageUtility.ResourceUtility.GetInstance().GetString("D0063M0445")
            Dim eli As ErrorListItem = _tubingSystem.ErrorLists.Add(ErrorListTypeKeys.SystemError, errorDescription, ErrorLevelKeys.Critical, leakDetectRemoteIu)
            Dim advice As String = MultiLanguageUtility.ResourceUtility.GetInstance().GetString("D0063M0446")
            eli.SubMessage = advice
        End If
    End Sub

End Class
