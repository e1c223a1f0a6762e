' Checks central controllers on a system drawing against their connection limits and writes
' error-list messages when a limit is exceeded. For each controller with a per-line limit,
' checkOuIuConnectCount picks which groups to count from the controller's place in the parent
' chain. It totals systems and control boards through the two getChildUnitCount overloads and
' compares the totals with limits summed over controllers that share its GroupKeyLineSetting. It
' also checks SHRM-e and SHRM Advance systems against their own under-central indoor limits.
' checkIuConnectCountByBMS runs a separate indoor-only check, counting through
' getChildUnitCountBMS, which climbs parents and follows controllers joined by the same
' JoinRs485Setting value. Counters and checked-key lists are passed ByRef, so every call in one
' walk adds to the same totals and skips groups already counted.
Option Strict Off
Option Explicit On

Imports Belnedex.CadDrawing
Imports Belnedex.DrawingObjects

Partial Public Class TubingSystemErrorCheck

    ''' <summary>
    ''' 室外ユニット接続台数チェック
    ''' </summary>
    ''' <param name="thumbnailImageGroups"></param>
    ''' <param name="centralControllerImages"></param>
    Private Sub checkOuIuConnectCount(ByVal thumbnailImageGroups As ThumbnailImageGroups, _
                                  ByVal centralControllerImages As CentralControllerImages)

        ' Totals filled by the main walk over the controller's own group or its manager chain.
        Dim countOutdoorUnit As Integer = 0
        Dim countOutdoorUnitVRF As Integer = 0
        Dim countIndoorUnit As Integer = 0
        Dim countIndoorUnitSHRM_e As Integer = 0

        'SHRM-eシステムの最上位と判断するためのチェックNG項目
        Dim checkedSHRMSysNames As List(Of String)
        ' The ByGroupKeys totals come only from the walk over a manager's GroupKeyLineSetting
        ' group, so they stay 0 for every controller that is not a manager with that setting.
        Dim countOutdoorUnitByGroupKeys As Integer = 0
        Dim countIndoorUnitByGroupKeys As Integer = 0
        Dim countIndoorUnitSHRM_eByGroupKeys As Integer = 0
        Dim checkSHRMSysNames As List(Of String)
        ' Lookup from a system key number to its TubingSystem, used by the SHRM checks further
        ' down.
        Dim systemKeys As TubingSystems = thumbnailImageGroups.TubingSystem.OwnerCollection

        ' indoorUnitCheckedSystemKeys collects the groups counted by the line-setting walk, and
        ' outdoorUnitCheckedSystemKeys collects those counted by the main walk. Both then drive
        ' the per-system error lines and the SHRM checks.
        Dim indoorUnitCheckedSystemKeys As New List(Of Integer)
        Dim outdoorUnitCheckedSystemKeys As New List(Of Integer)
        ' This list lives across all controllers in this call. Each system group gets at most
        ' one outdoor or indoor error line, whichever check reaches it first.
        Dim indoorUnitCheckedSystemKeysBk As New List(Of Integer)
        ' beforeCountOutdoorUnit holds the VRF outdoor count after the main walk.
        ' beforeCountOutdoorUnitVRF holds only the part added by the line-setting walk, which
        ' shares the countOutdoorUnitVRF counter.
        Dim beforeCountOutdoorUnit As Integer = 0
        Dim beforeCountOutdoorUnitVRF As Integer = 0
        For Each centralControllerImage As CentralControllerImage In centralControllerImages
            ' Every per-controller total and name list is reset here, before the limit test, so no
            ' count carries over from the previous controller.
            countOutdoorUnit = 0
            countOutdoorUnitVRF = 0
            countIndoorUnit = 0
            countIndoorUnitSHRM_e = 0
            checkedSHRMSysNames = New List(Of String)
            countOutdoorUnitByGroupKeys = 0
            countIndoorUnitByGroupKeys = 0
            countIndoorUnitSHRM_eByGroupKeys = 0
            checkSHRMSysNames = New List(Of String)
            beforeCountOutdoorUnit = 0
            beforeCountOutdoorUnitVRF = 0

            ' Controllers whose model has neither an outdoor nor an indoor line limit are not
            ' checked.
            If centralControllerImage.Master.OutUnitsByLine = 0 AndAlso centralControllerImage.Master.InUnitsByLine = 0 Then
                Continue For
            End If

            ' Limits for this controller alone. They are quoted in the messages, while the
            ' comparisons use sums over the controllers that share the line setting.
            Dim inUnitsByLine As Integer = GetCentralControllerLimitedValue(CheckParamType.InUnitsByLine, centralControllerImage)
            Dim outUnitsByLine As Integer = GetCentralControllerLimitedValue(CheckParamType.OutUnitsByLine, centralControllerImage)

            'RS確認メッセージを出力しない加算台数情報
            Dim inUnitsByLineSum As Integer = GetCentralControllerLimitedValue(CheckParamType.InUnitsByLine, centralControllerImage, , True)
            Dim outUnitsByLineSum As Integer = GetCentralControllerLimitedValue(CheckParamType.OutUnitsByLine, centralControllerImage, , True)

            ' 室外ユニットの接続台数が制限値以下であることを確認する
            If outUnitsByLine <> 0 OrElse inUnitsByLine <> 0 Then

                ' Used to decide whether this controller sits directly under a manager.
                Dim parent As CentralControllerImage = Nothing
                ' Only the first parent key is followed. Further parents do not affect the
                ' counts.
                If centralControllerImage.ParentKeys.Count > 0 Then
                    parent = centralControllerImages.SearchControllerKey(centralControllerImage.ParentKeys(0))
                End If

                ' Clearing here keeps each controller's group lists separate, while
                ' indoorUnitCheckedSystemKeysBk keeps its keys across controllers.
                outdoorUnitCheckedSystemKeys.Clear()
                indoorUnitCheckedSystemKeys.Clear()

                ' Managers count by key. Plain controllers, and schedule timers not under a
                ' manager, count their own group. Anything else is counted through the nearest
                ' manager above it.
                If centralControllerImage.IsManager Then
                    ' Only a manager with no manager directly above it counts its own group by
                    ' key. A nested manager is counted through its parent chain instead.
                    If parent Is Nothing OrElse parent.IsManager = False Then
                        getChildUnitCount(thumbnailImageGroups, centralControllerImages, centralControllerImage.GroupKey, _
                                                        countOutdoorUnit, countOutdoorUnitVRF, _
                                                        countIndoorUnit, countIndoorUnitSHRM_e, _
                                                        outdoorUnitCheckedSystemKeys, checkedSHRMSysNames)
                    Else
                        ' Pre-marking the parent's line-setting group as checked means the walk
                        ' through the parent below will not count it, so that group is left out of
                        ' this manager's main totals.
                        If parent.GroupKeyLineSetting.HasValue Then
                            If parent.GroupKeyLineSetting.HasValue Then outdoorUnitCheckedSystemKeys.Add(parent.GroupKeyLineSetting.Value)
                        End If
                        ' Passing the parent image walks the whole first-parent chain from the
                        ' top, counting each manager's own group and line-setting group once.
                        getChildUnitCount(thumbnailImageGroups, centralControllerImages, parent, _
                                                        countOutdoorUnit, countOutdoorUnitVRF, _
                                                        countIndoorUnit, countIndoorUnitSHRM_e, _
                                                        outdoorUnitCheckedSystemKeys, checkedSHRMSysNames)
                    End If
                    ' Snapshot of the VRF count from the main walk, taken before the line-setting
                    ' walk below adds to the same counter.
                    beforeCountOutdoorUnit = countOutdoorUnitVRF
                    If centralControllerImage.GroupKeyLineSetting.HasValue Then
                        If centralControllerImage.GroupKeyLineSetting.HasValue Then
                            ' The line-setting walk uses its own freshly cleared key list, so a
                            ' group already counted in the main walk can be counted again here,
                            ' into the ByGroupKeys totals.
                            getChildUnitCount(thumbnailImageGroups, centralControllerImages, centralControllerImage.GroupKeyLineSetting.Value, _
                                                            countOutdoorUnitByGroupKeys, countOutdoorUnitVRF, _
                                                            countIndoorUnitByGroupKeys, countIndoorUnitSHRM_eByGroupKeys, _
                                                            indoorUnitCheckedSystemKeys, checkSHRMSysNames)
                            ' Only the VRF systems added by this walk. For example, 3 from the
                            ' main walk and 2 more here give countOutdoorUnitVRF 5 and
                            ' beforeCountOutdoorUnitVRF 5 - 3 = 2.
                            beforeCountOutdoorUnitVRF = countOutdoorUnitVRF - beforeCountOutdoorUnit
                        End If

                    End If
                ElseIf centralControllerImage.IsController OrElse (centralControllerImage.IsScheduleTimer _
                    AndAlso (parent Is Nothing OrElse parent.IsManager = False)) Then
                    getChildUnitCount(thumbnailImageGroups, centralControllerImages, centralControllerImage.GroupKey, _
                                                    countOutdoorUnit, countOutdoorUnitVRF, _
                                                    countIndoorUnit, countIndoorUnitSHRM_e, _
                                                    outdoorUnitCheckedSystemKeys, checkedSHRMSysNames)
                    ' Non-manager controllers never run a line-setting walk, so
                    ' beforeCountOutdoorUnitVRF and countIndoorUnitByGroupKeys stay 0 for them.
                    ' The two linked-line checks at the end cannot fire for such controllers.
                    beforeCountOutdoorUnit = countOutdoorUnitVRF
                Else
                    ' Reached by schedule timers directly under a manager and by images that are
                    ' neither manager, controller nor schedule timer.
                    Dim parentControllerImage As CentralControllerImage = Nothing
                    Dim subParentControllerImage As CentralControllerImage = centralControllerImage

                    ' The loop climbs the first-parent chain to the nearest manager. A
                    ' controller without parents ends the loop before being tested, so a top
                    ' manager that has no parent is never picked here.
                    Do While subParentControllerImage.ParentKeys.Count > 0
                        If subParentControllerImage.IsManager Then
                            parentControllerImage = subParentControllerImage
                            Exit Do
                        End If
                        subParentControllerImage = centralControllerImages.SearchControllerKey(subParentControllerImage.ParentKeys(0))
                    Loop

                    If parentControllerImage IsNot Nothing Then
                        ' Counts come from the manager found and all managers above it, not from
                        ' this image's own group.
                        getChildUnitCount(thumbnailImageGroups, centralControllerImages, parentControllerImage, _
                                                    countOutdoorUnit, countOutdoorUnitVRF, _
                                                    countIndoorUnit, countIndoorUnitSHRM_e, _
                                                    outdoorUnitCheckedSystemKeys, checkedSHRMSysNames)
                    Else
                        If centralControllerImage.IsScheduleTimer Then
                            Dim dd As Boolean = centralControllerImage.IsScheduleTimerDrawHorizon
                        End If
                        ' No manager was found above, so only the controller's own group is
                        ' counted.
                        getChildUnitCount(thumbnailImageGroups, centralControllerImages, centralControllerImage.GroupKey, _
                                                    countOutdoorUnit, countOutdoorUnitVRF, _
                                                    countIndoorUnit, countIndoorUnitSHRM_e, _
                                                    outdoorUnitCheckedSystemKeys, checkedSHRMSysNames)
                    End If
                    ' As in the other branches, the outdoor comparison below uses this VRF
                    ' snapshot.
                    beforeCountOutdoorUnit = countOutdoorUnitVRF
                End If

                'RS確認メッセージを出力しない加算台数情報
                Dim sumInUnitsByLine As Integer = Aggregate cc In centralControllerImages Where cc.GroupKeyLineSetting = centralControllerImage.GroupKeyLineSetting Into Sum(GetCentralControllerLimitedValue(CheckParamType.OutUnitsByLine, cc))
                Dim sumOutUnitsByLine As Integer = Aggregate cc In centralControllerImages Where cc.GroupKeyLineSetting = centralControllerImage.GroupKeyLineSetting Into Sum(GetCentralControllerLimitedValue(CheckParamType.InUnitsByLine, cc))
                Dim sumInUnitsByLineLDCC As Integer = Aggregate cc In centralControllerImages Where cc.GroupKeyLineSetting = centralControllerImage.GroupKeyLineSetting Into Sum(GetCentralControllerLimitedValue(CheckParamType.OutUnitsByLine, cc, , True))
                Dim sumOutUnitsByLineLDCC As Integer = Aggregate cc In centralControllerImages Where cc.GroupKeyLineSetting = centralControllerImage.GroupKeyLineSetting Into Sum(GetCentralControllerLimitedValue(CheckParamType.InUnitsByLine, cc, , True))

                ' A summed limit of 0 turns the check off. The count compared is the VRF
                ' outdoor count from the main walk, not countOutdoorUnit.
                If sumInUnitsByLine > 0 AndAlso sumInUnitsByLine < beforeCountOutdoorUnit Then
                    ' The message quotes this controller's own limit, not the sum. For example,
                    ' two controllers on one line with limits 50 and 50 give a sum of 100, so 101
                    ' VRF systems trigger it and the text shows 50.
                    outputCentralControlErrorListMessage(CentralControlErrorListMessage.OutdoorUnitByLine, centralControllerImage, CentralControl.SearchTubingSystemList(centralControllerImage.GroupKey), _
                        centralControllerImage.Master.ModelNumber, outUnitsByLine)

                    ' outdoorUnitCheckedSystemKeys holds every group reached by the main walk, so
                    ' each of those groups not yet reported gets its own error line.
                    For Each key As Integer In outdoorUnitCheckedSystemKeys
                        If indoorUnitCheckedSystemKeysBk.Contains(key) = False Then
                            outputCentralControlErrorListSystems(thumbnailImageGroups, centralControllerImages, CentralControlErrorListMessage.OutdoorUnitByLine, key, _
                            centralControllerImage.Master.ModelNumber, outUnitsByLine)
                            indoorUnitCheckedSystemKeysBk.Add(key)
                            centralControllerImage.IsError = True
                        End If
                    Next
                End If
                ' countIndoorUnit is the ControlBoardCount(True) total plus one per image with a
                ' non-integer SystemKey. It is compared with the summed indoor limits.
                If sumOutUnitsByLine > 0 AndAlso sumOutUnitsByLine < countIndoorUnit Then
                    outputCentralControlErrorListMessage(CentralControlErrorListMessage.IndoorUnitByLine, centralControllerImage, CentralControl.SearchTubingSystemList(centralControllerImage.GroupKey), _
                        centralControllerImage.Master.ModelNumber, inUnitsByLine, String.Empty)

                    ' Per-system lines again come from the main-walk groups. A group already given
                    ' an outdoor line, by this or an earlier controller, gets no indoor line.
                    For Each key As Integer In outdoorUnitCheckedSystemKeys
                        If indoorUnitCheckedSystemKeysBk.Contains(key) = False Then
                            outputCentralControlErrorListSystems(thumbnailImageGroups, centralControllerImages, CentralControlErrorListMessage.IndoorUnitByLine, key, _
                            centralControllerImage.Master.ModelNumber, inUnitsByLine, String.Empty)
                            indoorUnitCheckedSystemKeysBk.Add(key)
                            centralControllerImage.IsError = True
                        End If
                    Next
                End If

                ' Flags and details for the SHRM summary messages. errSysKey and shrmAdvLimit keep
                ' the values from the last failing system found.
                Dim shrme As Boolean = False
                Dim shrmAdv As Boolean = False
                Dim shrmAdvLimit As Integer = 0
                Dim errSysKey As String = ""
                ' Checks every system in the main-walk groups. A SHRM-e, heat-recovery or SHRM
                ' Advance system fails only when its limit is above 0 and ControlBoardCount(False)
                ' exceeds it. Images whose SystemKey does not parse, or is not in the collection,
                ' are skipped.
                For Each key As Integer In outdoorUnitCheckedSystemKeys
                    Dim group As ThumbnailImageGroup = thumbnailImageGroups(key)
                    For Each image As ThumbnailImage In group.Items
                        Dim currnetSystemKey As Integer = 0
                        If Integer.TryParse(image.SystemKey, currnetSystemKey) = True Then
                            If systemKeys.Contains(currnetSystemKey) Then
                                Dim currentSystem As TubingSystem = systemKeys(currnetSystemKey)
                                If currentSystem.SystemDivision IsNot Nothing Then
                                    If currentSystem.SystemDivision.SystemCategoryKey = SystemTypeKeys.SHRM_e OrElse _
                                        currentSystem.SystemDivision.SystemCategoryKey = SystemTypeKeys.XCT_HeatRecovery Then
                                        If currentSystem.SystemDivision.UnderCentralIndoorCount > 0 AndAlso _
                                            currentSystem.ControlBoardCount(False) > currentSystem.SystemDivision.UnderCentralIndoorCount Then
                                            outputCentralControlErrorListSystems(image, centralControllerImages, CentralControlErrorListMessage.SHRM_e, key, _
                                                centralControllerImage.Master.ModelNumber, currentSystem.SystemDivision.UnderCentralIndoorCount, "(SHRM-e)")
                                            errSysKey = image.SystemKey
                                            shrme = True
                                        End If
                                    End If
                                End If
                                If currentSystem.SystemDivision IsNot Nothing Then
                                    Dim shrm As FixedSystemDivision = currentSystem.SystemDivision
                                    If shrm.SystemCategoryKey = SystemTypeKeys.SHRM_Advance_3pipe OrElse _
                                            shrm.SystemCategoryKey = SystemTypeKeys.SHRM_Advance_2pipe Then
                                        If shrm.UnderCentralIndoorCount > 0 Then
                                            If currentSystem.ControlBoardCount(False) > shrm.UnderCentralIndoorCount Then
                                                outputCentralControlErrorListSystems(image, centralControllerImages, CentralControlErrorListMessage.SHRM_e, key, _
                                                centralControllerImage.Master.ModelNumber, shrm.UnderCentralIndoorCount, "(SHRM Advance)")
                                                errSysKey = image.SystemKey
                                                shrmAdv = True
                                                shrmAdvLimit = shrm.UnderCentralIndoorCount
                                            End If
                                        End If
                                    End If
                                End If

                            End If
                        End If

                    Next
                Next
                ' Checks the systems in the line-setting groups. The list is empty unless this
                ' controller is a manager with a GroupKeyLineSetting. A group in both lists is
                ' checked, and can be reported, in each loop.
                For Each key As Integer In indoorUnitCheckedSystemKeys
                    Dim group As ThumbnailImageGroup = thumbnailImageGroups(key)
                    For Each image As ThumbnailImage In group.Items
                        Dim currnetSystemKey As Integer = 0
                        If Integer.TryParse(image.SystemKey, currnetSystemKey) = True Then
                            If systemKeys.Contains(currnetSystemKey) Then
                                Dim currentSystem As TubingSystem = systemKeys(currnetSystemKey)

                                If currentSystem.SystemDivision IsNot Nothing Then
                                    ' Unlike the loop above, this matches on the division Key
                                    ' rather than the category. A limit of 0 does not skip the
                                    ' check.
                                    If currentSystem.SystemDivision.Key = 201 OrElse _
                                        currentSystem.SystemDivision.Key = 202 Then
                                        If currentSystem.ControlBoardCount(False) > currentSystem.SystemDivision.UnderCentralIndoorCount Then
                                            outputCentralControlErrorListSystems(image, centralControllerImages, CentralControlErrorListMessage.SHRM_e, key, _
                                                                                    centralControllerImage.Master.ModelNumber, FixedDatas.SystemDivisions(201).UnderCentralIndoorCount, "(SHRM-e)")
                                            errSysKey = image.SystemKey
                                            shrme = True
                                        End If
                                    End If
                                End If
                                If currentSystem.SystemDivision IsNot Nothing Then
                                    Dim shrm As FixedSystemDivision = currentSystem.SystemDivision
                                    If shrm.SystemCategoryKey = SystemTypeKeys.SHRM_Advance_3pipe OrElse _
                                            shrm.SystemCategoryKey = SystemTypeKeys.SHRM_Advance_2pipe Then
                                        ' No zero-limit guard here either, so any system with
                                        ' boards over a limit of 0 is reported.
                                        If currentSystem.ControlBoardCount(False) > currentSystem.SystemDivision.UnderCentralIndoorCount Then
                                            ' Reported with the (SHRM-u) label, while the
                                            ' main-walk loop uses (SHRM Advance) for the same
                                            ' categories.
                                            outputCentralControlErrorListSystems(image, centralControllerImages, CentralControlErrorListMessage.SHRM_e, key, _
                                                                                    centralControllerImage.Master.ModelNumber, shrm.UnderCentralIndoorCount, "(SHRM-u)")
                                            errSysKey = image.SystemKey
                                            shrmAdv = True
                                            shrmAdvLimit = shrm.UnderCentralIndoorCount
                                        End If
                                    End If
                                End If

                            End If
                        End If

                    Next
                Next


                ' One summary message per controller, no matter how many systems failed. It is
                ' shown in addition to the per-system lines.
                If shrme Then
                    ' The summary uses the last failing system key and the division 201 limit. The
                    ' per-system lines above already named each failing system.
                    outputCentralControlErrorListMessage(CentralControlErrorListMessage.SHRM_e, centralControllerImage, errSysKey, _
                        centralControllerImage.Master.ModelNumber, FixedDatas.SystemDivisions(201).UnderCentralIndoorCount, "(SHRM-e)")
                    centralControllerImage.IsError = True
                End If
                If shrmAdv Then
                    ' Quotes the limit of the last failing SHRM Advance system, even when several
                    ' systems with different limits failed.
                    outputCentralControlErrorListMessage(CentralControlErrorListMessage.SHRM_e, centralControllerImage, errSysKey, _
                        centralControllerImage.Master.ModelNumber, shrmAdvLimit, "(SHRM-u)")
                    centralControllerImage.IsError = True
                End If

                ' beforeCountOutdoorUnitVRF is above 0 only after the line-setting walk ran, and
                ' that walk needs GroupKeyLineSetting to have a value. So the Value reads in this
                ' block have one to read.
                If sumInUnitsByLineLDCC > 0 AndAlso sumInUnitsByLineLDCC < beforeCountOutdoorUnitVRF Then
                    outputCentralControlErrorListMessage(CentralControlErrorListMessage.OutdoorUnitByLine, centralControllerImage, CentralControl.SearchTubingSystemList(centralControllerImage.GroupKey), _
                        centralControllerImage.Master.ModelNumber, outUnitsByLineSum)

                    ' Unlike the checks above, only the line-setting group itself gets a
                    ' per-system line, and only when no earlier check reported it.
                    If Not indoorUnitCheckedSystemKeysBk.Contains(centralControllerImage.GroupKeyLineSetting.Value) Then
                        outputCentralControlErrorListSystems(thumbnailImageGroups, centralControllerImages, CentralControlErrorListMessage.OutdoorUnitByLine, centralControllerImage.GroupKeyLineSetting.Value, _
                        centralControllerImage.Master.ModelNumber, outUnitsByLineSum)
                        indoorUnitCheckedSystemKeysBk.Add(centralControllerImage.GroupKeyLineSetting.Value)
                        centralControllerImage.IsError = True
                    End If
                End If

                ' countIndoorUnitByGroupKeys is only filled by the line-setting walk, so this
                ' check can only fire when GroupKeyLineSetting has a value.
                If sumOutUnitsByLineLDCC > 0 AndAlso sumOutUnitsByLineLDCC < countIndoorUnitByGroupKeys Then
                    outputCentralControlErrorListMessage(CentralControlErrorListMessage.IndoorUnitByLine, centralControllerImage, CentralControl.SearchTubingSystemList(centralControllerImage.GroupKey), _
                        centralControllerImage.Master.ModelNumber, inUnitsByLineSum, String.Empty)

                    If Not indoorUnitCheckedSystemKeysBk.Contains(centralControllerImage.GroupKeyLineSetting.Value) Then
                        outputCentralControlErrorListSystems(thumbnailImageGroups, centralControllerImages, CentralControlErrorListMessage.IndoorUnitByLine, centralControllerImage.GroupKeyLineSetting.Value, _
                        centralControllerImage.Master.ModelNumber, inUnitsByLineSum, String.Empty)
                        indoorUnitCheckedSystemKeysBk.Add(centralControllerImage.GroupKeyLineSetting.Value)
                        centralControllerImage.IsError = True
                    End If
                End If

            End If
        Next


    End Sub

    ''' <summary>
    ''' システム図のグループ内に含まれるユニット数を取得する(ネスト)
    ''' </summary>
    Private Sub getChildUnitCount(thumbnailImageGroups As ThumbnailImageGroups, _
                                  centralControllerImages As CentralControllerImages, _
                                  groupKey As Integer, _
                                  ByRef countOutdoorUnit As Integer, _
                                    ByRef countOutdoorUnitVRF As Integer, _
                                  ByRef countIndoorUnit As Integer, _
                                  ByRef countIndoorUnitSHRM_e As Integer, _
                                  ByRef checkedGroupKey As List(Of Integer), _
                                  ByRef systemNames As List(Of String))

        ' The tubing-system collection used to turn an image's SystemKey text into a system.
        Dim systemKeys As TubingSystems = thumbnailImageGroups.TubingSystem.OwnerCollection

        'グループキーを保管する
        If checkedGroupKey.Contains(groupKey) Then Exit Sub
        ' Marking the key before counting makes a second call with the same key and list add
        ' nothing.
        checkedGroupKey.Add(groupKey)
        ' The group is looked up by key in the thumbnail collection. Each image in it stands for
        ' one system or, when its key is not numeric, one unit.
        Dim thumbnailImageGroup As ThumbnailImageGroup = thumbnailImageGroups(groupKey)

        For Each thumbnailImage As ThumbnailImage In thumbnailImageGroup.Items
            Dim systemKey As Integer = 0
            If Integer.TryParse(thumbnailImage.SystemKey, systemKey) Then
                If systemKeys.Contains(systemKey) Then
                    Dim tubingSystem As TubingSystem = systemKeys(systemKey)
                    ' Names are added per image, so a system that appears in two counted groups is
                    ' named twice.
                    systemNames.Add(tubingSystem.SystemName)
                    ' Outdoor units are counted per system, not per unit: a system with one or
                    ' more outdoor units adds 1. For example, three systems where one has no
                    ' outdoor unit add 2.
                    countOutdoorUnit += IIf(tubingSystem.OutdoorUnits.Count = 0, 0, 1)
                    ' Indoor units use the system's ControlBoardCount(True), while the SHRM total
                    ' below uses ControlBoardCount(False).
                    countIndoorUnit += tubingSystem.ControlBoardCount(True)
                    ' SystemDivision must be set for every system reached here, because it is
                    ' read without a Nothing test.
                    If tubingSystem.SystemDivision.SystemCategoryKey = SystemTypeKeys.SHRM_e OrElse _
                        tubingSystem.SystemDivision.SystemCategoryKey = SystemTypeKeys.XCT_HeatRecovery Then
                        ' SHRM-e, heat-recovery and both SHRM Advance categories all add to the
                        ' same countIndoorUnitSHRM_e total.
                        countIndoorUnitSHRM_e += tubingSystem.ControlBoardCount(False)
                    End If
                    If tubingSystem.SystemDivision.SystemCategoryKey = SystemTypeKeys.SHRM_Advance_2pipe OrElse _
                            tubingSystem.SystemDivision.SystemCategoryKey = SystemTypeKeys.SHRM_Advance_3pipe Then
                        countIndoorUnitSHRM_e += tubingSystem.ControlBoardCount(False)
                    End If
                    If tubingSystem.IsVRF Then
                        ' VRF systems with an outdoor unit also add 1 to this second total, by the
                        ' same one-per-system rule.
                        countOutdoorUnitVRF += IIf(tubingSystem.OutdoorUnits.Count = 0, 0, 1)
                    End If
                End If
            Else
                ' An image whose SystemKey is not an integer counts as one indoor unit. An
                ' integer key not found in the collection counts as nothing.
                countIndoorUnit += 1
            End If
        Next thumbnailImage
    End Sub

    ''' <summary>
    ''' システム図のグループ内に含まれるユニット数を取得する(ネスト)
    ''' </summary>
    Private Sub getChildUnitCount(thumbnailImageGroups As ThumbnailImageGroups, _
                                  centralControllerImages As CentralControllerImages, _
                                  item As CentralControllerImage, _
                                  ByRef countOutdoorUnit As Integer, _
                                    ByRef countOutdoorUnitVRF As Integer, _
                                  ByRef countIndoorUnit As Integer, _
                                  ByRef countIndoorUnitSHRM_e As Integer, _
                                  ByRef checkedGroupKey As List(Of Integer), _
                                  ByRef systemNames As List(Of String))

        Dim systemKeys As TubingSystems = thumbnailImageGroups.TubingSystem.OwnerCollection
        ' For example, take a chain where A is the top manager, B a controller and C a manager.
        ' Called with C, the walk recurses to A first and counts A's groups. It adds nothing for
        ' B, then counts any of C's groups not already counted.
        Dim parent As CentralControllerImage
        ' Ancestors are walked first, by first parent only, so counting runs from the top of
        ' the chain down. The parent chain must end, because a cycle in ParentKeys would
        ' recurse without limit.
        If item.ParentKeys.Count > 0 Then
            parent = centralControllerImages.SearchControllerKey(item.ParentKeys(0))
            getChildUnitCount(thumbnailImageGroups, centralControllerImages, parent, _
                              countOutdoorUnit, countOutdoorUnitVRF, _
                              countIndoorUnit, countIndoorUnitSHRM_e, _
                              checkedGroupKey, systemNames)
        End If

        ' Only managers contribute units of their own. Other controllers on the chain only
        ' pass the walk upward.
        If item.IsManager Then
            ' This manager's groups that are not yet counted in the walk: at most its GroupKey and
            ' its GroupKeyLineSetting group.
            Dim outdoorUnitCheckedSystemKeys As New List(Of Integer)

            ' A group already in checkedGroupKey is skipped. A group shared by several
            ' managers in one walk is therefore counted once.
            If Not checkedGroupKey.Contains(item.GroupKey) Then
                outdoorUnitCheckedSystemKeys.Add(item.GroupKey)
                checkedGroupKey.Add(item.GroupKey)
            End If
            If item.GroupKeyLineSetting.HasValue Then
                If item.GroupKeyLineSetting.HasValue Then
                    If Not checkedGroupKey.Contains(item.GroupKeyLineSetting.Value) Then
                        outdoorUnitCheckedSystemKeys.Add(item.GroupKeyLineSetting.Value)
                        checkedGroupKey.Add(item.GroupKeyLineSetting.Value)
                    End If
                End If
            End If

            ' Counting mirrors the group-key overload. Each system with outdoor units adds one to
            ' the outdoor and VRF counts, indoor units come from ControlBoardCount(True), and each
            ' image with a non-integer key adds one indoor unit.
            For Each groupKeyTmp As Integer In outdoorUnitCheckedSystemKeys
                Dim thumbnailImageGroup As ThumbnailImageGroup = thumbnailImageGroups(groupKeyTmp)
                For Each thumbnailImage As ThumbnailImage In thumbnailImageGroup.Items
                    Dim systemKey As Integer = 0
                    If Integer.TryParse(thumbnailImage.SystemKey, systemKey) Then
                        If systemKeys.Contains(systemKey) Then
                            Dim tubingSystem As TubingSystem = systemKeys(systemKey)
                            systemNames.Add(tubingSystem.SystemName)
                            countOutdoorUnit += IIf(tubingSystem.OutdoorUnits.Count = 0, 0, 1)
                            countIndoorUnit += tubingSystem.ControlBoardCount(True)
                            If tubingSystem.SystemDivision.SystemCategoryKey = SystemTypeKeys.SHRM_e OrElse _
                                tubingSystem.SystemDivision.SystemCategoryKey = SystemTypeKeys.XCT_HeatRecovery Then
                                countIndoorUnitSHRM_e += tubingSystem.ControlBoardCount(False)
                            End If
                            If tubingSystem.SystemDivision.SystemCategoryKey = SystemTypeKeys.SHRM_Advance_2pipe OrElse _
                                    tubingSystem.SystemDivision.SystemCategoryKey = SystemTypeKeys.SHRM_Advance_3pipe Then
                                countIndoorUnitSHRM_e += tubingSystem.ControlBoardCount(False)
                            End If
                            If tubingSystem.IsVRF Then
                                countOutdoorUnitVRF += IIf(tubingSystem.OutdoorUnits.Count = 0, 0, 1)
                            End If
                        End If
                    Else
                        countIndoorUnit += 1
                    End If
                Next thumbnailImage
            Next

        End If

    End Sub

    ''' <summary>
    ''' BMS台数チェック
    ''' </summary>
    ''' <param name="thumbnailImageGroups"></param>
    ''' <param name="centralControllerImages"></param>
    Private Sub checkIuConnectCountByBMS(ByVal thumbnailImageGroups As ThumbnailImageGroups, _
                                  ByVal centralControllerImages As CentralControllerImages)
        ' One indoor total per controller, reset before each count.
        Dim countIndoorUnit As Integer = 0
        Dim checkedGroupKey As New List(Of Integer)
        For Each centralControllerImage As CentralControllerImage In centralControllerImages

            ' Models without a BMS indoor limit are not checked.
            If centralControllerImage.Master.InUnitsByBMS = 0 Then
                Continue For
            End If

            'GUI上の上位コントローラとのRS200番地を設定しているチェック
            Dim inUnitsByBMS As Integer = 0
            ' The limit depends on the setup. With a linked line, or a model with RelayIFmax
            ' above 0, the BMS limit applies. Otherwise the per-line indoor limit is used.
            If centralControllerImage.GroupKeyLineSetting.HasValue Then
                If centralControllerImage.GroupKeyLineSetting.HasValue Then
                    inUnitsByBMS = centralControllerImage.Master.InUnitsByBMS
                End If
            Else
                If centralControllerImage.Master.RelayIFmax > 0 Then
                    inUnitsByBMS = centralControllerImage.Master.InUnitsByBMS
                Else
                    ' For example, a model with no linked line and RelayIFmax 0 is checked against
                    ' its InUnitsByLine value, even when its InUnitsByBMS is nonzero.
                    inUnitsByBMS = centralControllerImage.Master.InUnitsByLine
                End If
            End If
            ' A resolved limit of 0 turns the check off.
            If inUnitsByBMS = 0 Then Continue For

            countIndoorUnit = 0
            ' The key list is reused, so it must be emptied before each controller's count.
            checkedGroupKey.Clear()
            ' A horizontally drawn schedule timer counts nothing, so its count stays 0 and it
            ' is never reported.
            If centralControllerImage.IsScheduleTimer AndAlso centralControllerImage.IsScheduleTimerDrawHorizon Then
            Else
                ' The walk starts at the controller itself. It may reach its managers and other
                ' controllers joined through JoinRs485Setting.
                getChildUnitCountBMS(thumbnailImageGroups, centralControllerImages, centralControllerImage, _
                                      countIndoorUnit, checkedGroupKey)
            End If

            ' 室内ユニットの接続台数が制限値以下であることを確認する
            If inUnitsByBMS < countIndoorUnit Then
                ' Only the summary message is written. This check adds no per-system lines and
                ' does not set IsError.
                outputCentralControlErrorListMessage(CentralControlErrorListMessage.IndoorUnitByLine, centralControllerImage, CentralControl.SearchTubingSystemList(centralControllerImage.GroupKey), _
                    centralControllerImage.Master.ModelNumber, inUnitsByBMS, String.Empty)
            End If
        Next
    End Sub

    ''' <summary>
    ''' システム図のグループ内に含まれるユニット数を取得する(ネスト)
    ''' </summary>
    Private Sub getChildUnitCountBMS(thumbnailImageGroups As ThumbnailImageGroups, _
                                        ByVal centralControllerImages As CentralControllerImages, _
                                        item As CentralControllerImage, _
                                        ByRef countIndoorUnit As Integer, _
                                        ByRef checkedGroupKey As List(Of Integer))

        '上位コントローラ
        Dim parent As CentralControllerImage = item

        ' These dummies receive the outdoor and SHRM counts that the shared counting routines
        ' also produce.
        Dim dummyCountOutdoorUnit As Integer
        Dim dummyCountOutdoorUnitVRF As Integer
        Dim dummyCountIndoorUnitSHRM_e As Integer
        Dim dummySystemNames As New List(Of String)

        ' Each pass handles one controller on the first-parent chain. The loop condition is tested
        ' only after moving up, so the start item's own JoinRs485Setting entry is never looked at.
        Do
            If parent.IsManager Then
                ' Every manager passed on the way up adds its linked-line group.
                If parent.GroupKeyLineSetting.HasValue Then
                    If parent.GroupKeyLineSetting.HasValue Then
                        ' Because checkedGroupKey is shared, the recursive counter called below
                        ' finds this group already marked and does not count it again.
                        getChildUnitCount(thumbnailImageGroups, centralControllerImages, parent.GroupKeyLineSetting.Value, _
                                          dummyCountOutdoorUnit, dummyCountOutdoorUnitVRF, _
                                                countIndoorUnit, dummyCountIndoorUnitSHRM_e, _
                                                checkedGroupKey, dummySystemNames)
                    End If
                End If
            End If

            '第一階層グループマネージャー
            If parent.ParentKeys.Count = 0 Then
                ' A controller with no parents is the top of its chain. Its own group is counted,
                ' and the walk ends without looking at joined controllers.
                getChildUnitCount(thumbnailImageGroups, centralControllerImages, parent.GroupKey, _
                                  dummyCountOutdoorUnit, dummyCountOutdoorUnitVRF, _
                                        countIndoorUnit, dummyCountIndoorUnitSHRM_e, _
                                        checkedGroupKey, dummySystemNames)
                Exit Sub
            End If

            ' A manager with a parent hands the rest of the walk to the recursive counter,
            ' which climbs the remaining chain.
            If parent.IsManager Then
                '上位のグループマネージャー
                getChildUnitCount(thumbnailImageGroups, centralControllerImages, parent, _
                                        dummyCountOutdoorUnit, dummyCountOutdoorUnitVRF, _
                                                countIndoorUnit, dummyCountIndoorUnitSHRM_e, _
                                                checkedGroupKey, dummySystemNames)
                Exit Sub
            End If

            ' A non-manager with a parent adds nothing itself. The walk moves to its first parent,
            ' and the loop stops when that parent has an entry in JoinRs485Setting.
            parent = centralControllerImages.SearchControllerKey(parent.ParentKeys(0))
        Loop While centralControllerImages.JoinRs485Setting.ContainsKey(parent.Key) = False

        ' Reached only when a non-manager chain leads to a controller listed in JoinRs485Setting.
        ' Every controller with the same join value, the one reached included, is walked in turn
        ' with the same total and key list. Groups shared between them are therefore counted once.
        Dim numberJoinAddress As Integer = centralControllerImages.JoinRs485Setting(parent.Key)
        For Each kvp As KeyValuePair(Of Integer, Integer) In centralControllerImages.JoinRs485Setting
            If kvp.Value = numberJoinAddress Then
                Dim joinD As CentralControllerImage = centralControllerImages.SearchControllerKey(kvp.Key)
                ' Each joined controller restarts the full walk, including its own climb and any
                ' further joins.
                getChildUnitCountBMS(thumbnailImageGroups, centralControllerImages, joinD, countIndoorUnit, checkedGroupKey)
            End If
        Next
    End Sub

End Class
