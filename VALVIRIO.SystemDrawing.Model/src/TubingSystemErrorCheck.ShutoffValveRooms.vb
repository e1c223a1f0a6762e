' Runs a set of design checks on a tubing system and records each problem in
' _tubingSystem.ErrorLists as a system error or a room warning. The checks cover the minimum
' main-pipe length when a main tube feeds a solenoid or shutoff valve, the weighted liquid-pipe
' length for side-blow outdoor units that have shutoff valves, the indoor-unit count below each
' shutoff valve, and the room placement of flow selectors, shutoff valves and PMV kits against the
' R32 graph area and leak detector fittings. Each check reads the shared _tubingSystem and builds
' its text from _langUty message keys, using the shared _descStr and _advStr fields as scratch.
' Lengths are formatted with units through _unitSet before ReplaceErrorText fills them into a
' template. CheckPortMerged is a separate helper that finds the tube merging with a given tube on
' adjacent ports of a FlowSelector shape.
Imports MELRERO.NetTypeConverter
Imports OBDALIA.Common
Imports Belnedex.DrawingObjects

Partial Public Class TubingSystemErrorCheck

#Region "Property"
#End Region 'Property

#Region "Public Method"

#End Region 'Public Method

#Region "Private Method"

    ''' <summary>
    ''' FlowSelectorの隣接ポートで合流する相手の配管を取得する
    ''' </summary>
    ''' <param name="fs">FlowSelector</param>
    ''' <param name="item">計算対象部材（Tube）</param>
    ''' <returns>合流する相手の配管（Tube）</returns>
    ''' <remarks>
    ''' </remarks>
    Private Function CheckPortMerged(ByVal fs As FlowSelector, ByVal item As Object) As Tube

        ' tube2 stays Nothing unless the adjacent-port test succeeds, so every early exit returns
        ' Nothing.
        Dim tube2 As Tube = Nothing
        Dim targetTube As Tube = TryCast(item, Tube)
        Dim outBranch As Branch = Nothing
        ' AndAlso binds tighter than OrElse, so this exits when item is not a Tube, when SeriesKey
        ' is neither 1 nor 5, or when fs has no shape; fs is not read if item is not a Tube.
        If IsNothing(targetTube) = True OrElse (fs.Master.SeriesKey <> 1 AndAlso fs.Master.SeriesKey <> 5 OrElse IsNothing(fs.Shape)) Then
            Return tube2
        End If
        ' A tube with any number of downstream items other than one leaves outBranch as Nothing,
        ' and the next test exits.
        If targetTube.OutItems.Count = 1 Then
            outBranch = TryCast(targetTube.OutItems.Item(0), Branch)
        End If
        ' The branch must merge exactly two inputs for a partner tube to exist.
        If IsNothing(outBranch) = True OrElse outBranch.InItems.Count() <> 2 Then
            Return tube2
        End If
        ' Takes input 1 when input 0 is targetTube, and input 0 otherwise, including when
        ' targetTube is not among the inputs.
        Dim tube1 As Tube = TryCast(outBranch.InItems.Item(0), Tube)
        If tube1 Is targetTube Then
            tube1 = TryCast(outBranch.InItems.Item(1), Tube)
        End If
        ' TryCast gives Nothing when the other input is not a Tube, such as a fitting.
        If IsNothing(tube1) = True Then
            Return tube2
        End If
        ' The range stops at Count-2 so that i+1 stays a valid index; with 8 points, i runs 2..6
        ' and i+1 reaches 7, and with fewer than 4 points the loop body never runs. Only the first
        ' point touching targetTube decides the result: an odd index ends with Nothing, and an
        ' even index needs tube1 on i+1. For example, targetTube on point 4 and tube1 on point 5
        ' returns tube1, while targetTube on point 5 returns Nothing.
        For i As Integer = 2 To CType(fs.Shape, SdoShape).FunctionPoints.Count - 2
            If targetTube.CheckConnection(CType(fs.Shape, SdoShape).FunctionPoints.Item(i).Location) Then
                If i Mod 2 <> 0 Then
                    Exit For
                End If
                If Not tube1.CheckConnection(CType(fs.Shape, SdoShape).FunctionPoints.Item(i + 1).Location) Then
                    Exit For
                End If
                tube2 = tube1
                Exit For
            End If
        Next
        Return tube2
    End Function

    ''' <summary>
    ''' 主管の長さがチャージ量から求めた最低必要長さに満たない場合、
    ''' エラーメッセージへ出力する
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    Private Sub CheckMainPipeMinimumLength()

        ' GetMainTubeLength returns the total main length and fills convertTuberList with the
        ' tubes it measured; both are used below.
        Dim convertTuberList As New List(Of Tube)
        Dim convertTuberLength As Decimal = _tubingSystem.Connection.GetMainTubeLength(_tubingSystem.MainTube, False, Nothing, convertTuberList)
        Dim existShutOff As Boolean = False
        ' The length check applies only when some main tube has exactly one downstream item and
        ' that item is a solenoid valve or shutoff valve.
        For Each convertTube As Tube In convertTuberList
            If convertTube.OutItems.Count = 1 Then
                Dim enumTye As ObjectTypeKeys = GlobalModule.GetObjectType(convertTube.OutItems(0))
                If enumTye = ObjectTypeKeys.電磁弁 OrElse enumTye = ObjectTypeKeys.シャットオフバルブ Then
                    existShutOff = True
                    Exit For
                End If
            End If
        Next
        If existShutOff = False Then Return

        ' The required length is (additional charge − 30) × 3. For example, a charge of 50 gives
        ' (50 − 30) × 3 = 60, so a main length of 45 raises the error. A charge of 30 or less
        ' gives chargeVal ≤ 0 and skips the check.
        Dim subPipeLen As Decimal = 30
        Dim twoRatio As Integer = 3

        Dim chargeVal As Decimal = (CDec(_tubingSystem.AdditionalChargeAmount(True)) - subPipeLen) * twoRatio

        If chargeVal <= 0 Then Return

        If convertTuberLength >= chargeVal Then Return

        ' The sub-message template D0063M0448 receives the measured main length first and the
        ' required length second, both as unit-formatted text.
        _descStr = _langUty.GetString("D0063M0122")
        Dim errorItem As ErrorListItem = _tubingSystem.ErrorLists.Add(ErrorListTypeKeys.SystemError, _descStr, ErrorLevelKeys.Critical, Nothing)
        _advStr = _langUty.GetString("D0063M0448")

        Dim mainPileLen As String = _unitSet.BaseUnitToUnitWithUnitText(GlobalModule.PhysicalUnitType.Length, convertTuberLength, False, False)
        Dim chargeStr As String = _unitSet.BaseUnitToUnitWithUnitText(GlobalModule.PhysicalUnitType.Length, chargeVal, False, False)
        _advStr = ReplaceErrorText(_advStr, mainPileLen, chargeStr, "")
        errorItem.SubMessage = _advStr
    End Sub

    ''' <summary>
    ''' サイドブローの室外機で電磁弁がある場合、配管長さをチェックする
    ''' </summary>
    Private Sub ShutoffValve_onSideBlow()
        ' The check runs only when the outdoor unit image name contains "side" in any letter case
        ' and at least one shutoff valve exists.
        Dim ouModel As FixedOutdoorUnit = _tubingSystem.GetSystemOuMaster()
        If ouModel Is Nothing OrElse Not ouModel.PropertyImageName.ToLower.Contains("side") Then Return
        If _tubingSystem.ShutoffValves.Any = False Then Return

        ' The liquid diameters at index 1 and 2 of Piping_Diameters act as exact-match buckets; a
        ' tube with any other liquid diameter adds nothing to either sum.
        Dim lName As Decimal = FixedDatas.Piping_Diameters(1).Diameter
        Dim m3Name As Decimal = FixedDatas.Piping_Diameters(2).Diameter
        Dim lLnen As Decimal = 0
        Dim m3Lnen As Decimal = 0
        '電磁弁上流にないチューブの長さ
        For Each t As Tube In _tubingSystem.Tubes
            ' A non-Nothing result means a shutoff valve lies above this tube, so the tube is left
            ' out of both sums.
            If _tubingSystem.Connection.FindUpperShutoffValve(CObj(t), Nothing) IsNot Nothing Then Continue For
            Dim diam As Decimal = t.GetPipeSize().Liquid
            If diam = lName Then
                lLnen += t.Length
            ElseIf diam = m3Name Then
                m3Lnen += t.Length
            End If
        Next

        '立ち管を考慮
        For Each riserItem As Riser In _tubingSystem.Risers
            ' A riser with no inputs has nothing that could qualify, so it is skipped.
            If riserItem.InItems.Count <= 0 Then
                Continue For
            End If
            For Each riserContent As Object In riserItem.InItems
                Dim riserTypeKey As ObjectTypeKeys = GlobalModule.GetObjectType(riserContent)

                '立ち管につながっているのは配管の時は処理しない
                If riserTypeKey = Model.ObjectTypeKeys.配管 Then
                    Continue For
                End If

                '立ち管につながっているのは配管じゃないは以下の処理をする
                If riserTypeKey <> Model.ObjectTypeKeys.立ち管 Then
                    ' Only inputs that are themselves risers pass, and each one adds the length of
                    ' this riser's own Tube.
                    Continue For
                End If
                If riserItem.Tube Is Nothing Then
                    Continue For
                End If
                If _tubingSystem.Connection.FindUpperShutoffValve(riserContent, Nothing) IsNot Nothing Then '電磁弁の上にいない場合は
                    Continue For
                End If
                ' The same diameter bucketing is used as in the tube loop. The riser's Tube length
                ' is added once for each qualifying input, so a riser with two riser inputs adds
                ' it twice.
                Dim diam As Decimal = riserItem.Tube.GetPipeSize().Liquid
                If diam = lName Then
                    lLnen += riserItem.Tube.Length
                ElseIf diam = m3Name Then
                    m3Lnen += riserItem.Tube.Length
                End If
            Next
        Next

        '長さを足す
        Dim m3LogeLen As Decimal = m3Lnen + (CDec(lLnen) / 3)
        ' The limit is (charge − 8) × 14. A charge of 10 gives 28, so the total of 30 passes,
        ' while a charge of 11 gives 42 and raises the error. A charge of 8 or less gives a limit
        ' ≤ 0, which any non-negative total meets.
        Dim maxLeng As Decimal = (CDec(_tubingSystem.AdditionalChargeAmount(True)) - 8) * 14
        If m3LogeLen >= maxLeng Then Return
        ' This uses the same D0063M0448 sub-message template as the main-pipe check, filled with
        ' the weighted length and the limit.
        _descStr = _langUty.GetString("D0063M0447")
        Dim errorItem As ErrorListItem = _tubingSystem.ErrorLists.Add(ErrorListTypeKeys.SystemError, _descStr, ErrorLevelKeys.Critical, Nothing)
        _advStr = _langUty.GetString("D0063M0448")
        Dim m3Str As String = _unitSet.BaseUnitToUnitWithUnitText(GlobalModule.PhysicalUnitType.Length, m3LogeLen, False, False)
        Dim maxStr As String = _unitSet.BaseUnitToUnitWithUnitText(GlobalModule.PhysicalUnitType.Length, maxLeng, False, False)
        _advStr = ReplaceErrorText(_advStr, m3Str, maxStr, "")
        errorItem.SubMessage = _advStr
    End Sub

    ''' <summary>
    ''' Reports shutoff valves that have more indoor units below them than their master's MaxIUcount
    ''' allows. Valves with no master or a limit of 0 are ignored. The list is keyed by the limit,
    ''' so only the first offending valve for each limit value is reported, and the reports come out
    ''' in ascending order of limit.
    ''' </summary>
    Private Sub ShutoffValve_IuCount()
        Dim shutOffDic As New SortedList(Of Integer, Object())

        For Each SO As ShutoffValve In _tubingSystem.ShutoffValves
            If SO.Master Is Nothing OrElse SO.Master.MaxIUcount = 0 Then Continue For
            Dim connIus As Integer = _tubingSystem.Connection.GetBottomConnectedIndoorUnits(SO, Nothing).Count
            ' Example: a valve with limit 4 and 6 units below it adds {valve, 6}. A later valve
            ' with limit 4 and 7 units is skipped because key 4 already exists.
            If connIus <= SO.Master.MaxIUcount OrElse shutOffDic.Keys.Contains(SO.Master.MaxIUcount) Then Continue For
            shutOffDic.Add(SO.Master.MaxIUcount, {SO, connIus})
        Next

        If shutOffDic.Any = False Then Return

        For Each itemDic As KeyValuePair(Of Integer, Object()) In shutOffDic
            _descStr = _langUty.GetString("D0063M0449")
            ' The error is attached to the valve stored in Value(0). The sub-message receives the
            ' actual unit count first and the limit second.
            Dim errorItem As ErrorListItem = _tubingSystem.ErrorLists.Add(ErrorListTypeKeys.SystemError, _descStr, ErrorLevelKeys.Critical, itemDic.Value(0))
            _advStr = _langUty.GetString("D0063M0450")
            _advStr = ReplaceErrorText(_advStr, itemDic.Value(1).ToString(), itemDic.Key.ToString(), "")
            errorItem.SubMessage = _advStr
        Next
    End Sub

    Private Sub ChkCRCWarning()
    End Sub

    ''' <summary>
    ''' FlowSelectorとシャットオフバルブのSV室設置チェック
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    Private Sub ChkFsSVRooms()
        ' The first flow selector with no room that is not marked unoccupied is preferred,
        ' otherwise the first such shutoff valve. One error covers both kinds; for example, 2 flow
        ' selectors and 3 valves give "(x5)" attached to the first flow selector.
        Dim itemObj As Object = Nothing
        Dim firstLayerFs As IEnumerable(Of FlowSelector) = _tubingSystem.FlowSelectors.Where(Function(fs As FlowSelector) fs.Room Is Nothing AndAlso Not fs.RoomUnoccupied)
        Dim firstLayerShutoff As IEnumerable(Of ShutoffValve) = _tubingSystem.ShutoffValves.Where(Function(sv As ShutoffValve) sv.Room Is Nothing AndAlso sv.RoomUnoccupied = False)

        If firstLayerFs.Any Then
            itemObj = firstLayerFs.First
        ElseIf firstLayerShutoff.Any Then
            itemObj = firstLayerShutoff.First
        End If

        If itemObj IsNot Nothing Then
            Dim errorCount As Integer = firstLayerFs.Count + firstLayerShutoff.Count
            _descStr = _langUty.GetString("D0063M0415") + " (x" + errorCount.ToString() + ")"
            Dim errorItem As ErrorListItem = _tubingSystem.ErrorLists.Add(ErrorListTypeKeys.SystemError, _descStr, ErrorLevelKeys.Critical, itemObj)
            _advStr = _langUty.GetString("D0063M0469")
            errorItem.SubMessage = _advStr
        End If
        Dim itemClass0 As Object = Nothing
        Dim itemClass1 As Object = Nothing
        Dim itemClass2 As Object = Nothing
        Dim itemClass3 As Object = Nothing
        Dim itemClass4 As Object = Nothing
        Dim itemClass5D2 As Object = Nothing
        Dim leakDetectorNoEn378 As New List(Of Object)
        Dim leakDetectorIFNoEn378 As New List(Of Object)
        ' Each itemClass slot keeps only the first object that lands in it, and flow selectors are
        ' scanned before shutoff valves, so each slot yields at most one warning.
        For Each fs As FlowSelector In _tubingSystem.FlowSelectors.Where(Function(fss As FlowSelector) fss.Room IsNot Nothing)
            ' Room R32 information is refreshed before GraphArea is read, so the classification
            ' uses the room's current state.
            fs.Room.RefreshR32Info(_tubingSystem, False, Nothing)
            ' In AreaB, a lowest or move-restricted room goes to slot 2 when it has neither a leak
            ' detector nor RoomWithin710mofLD, and to slot 1 otherwise; other AreaB rooms go to
            ' slot 0 only in the first case. In AreaC, a lowest room always goes to slot 5D2, and
            ' other rooms go to slot 4 or slot 3 by the same test. Any other area fills no slot.
            Select Case fs.Room.R32Information.GraphArea
                Case R32GraphAreas.AreaB
                    If fs.Room.LowestCheck OrElse fs.Room.MoveRestricted Then
                        If Not fs.HasLeakDetector AndAlso Not fs.RoomWithin710mofLD Then
                            If itemClass2 Is Nothing Then itemClass2 = fs
                        Else
                            If itemClass1 Is Nothing Then itemClass1 = fs
                        End If
                    Else
                        If Not fs.HasLeakDetector AndAlso Not fs.RoomWithin710mofLD Then
                            If itemClass0 Is Nothing Then itemClass0 = fs
                        End If
                    End If
                Case R32GraphAreas.AreaC
                    If fs.Room.LowestCheck Then
                        If itemClass5D2 Is Nothing Then itemClass5D2 = fs
                    Else
                        If Not fs.HasLeakDetector AndAlso Not fs.RoomWithin710mofLD Then
                            If itemClass4 Is Nothing Then itemClass4 = fs
                        Else
                            If itemClass3 Is Nothing Then itemClass3 = fs
                        End If
                    End If
            End Select
            ' The detector fitting check applies only to items with a leak detector. Where EN378
            ' safety must be checked, a missing interface or battery kit is flagged; elsewhere,
            ' only a missing interface is.
            If fs.HasLeakDetector = False Then
                Continue For
            End If
            If _tubingSystem.NeedCheckEN378Safety(fs.Room) Then
                If fs.HasLeakDetectorInterface = False OrElse fs.HasLDIFBatteryKit = False Then
                    leakDetectorNoEn378.Add(fs)
                End If
            Else
                If fs.HasLeakDetectorInterface = False Then
                    leakDetectorIFNoEn378.Add(fs)
                End If
            End If
        Next

        ' Shutoff valves share the same slots and lists as flow selectors, so a slot already taken
        ' by a flow selector keeps it.
        For Each sv As ShutoffValve In _tubingSystem.ShutoffValves.Where(Function(ssv As ShutoffValve) ssv.Room IsNot Nothing)
            If sv.Room Is Nothing Then Continue For
            sv.Room.RefreshR32Info(_tubingSystem, False, Nothing)
            Select Case sv.Room.R32Information.GraphArea
                Case R32GraphAreas.AreaB
                    If sv.Room.LowestCheck OrElse sv.Room.MoveRestricted Then
                        If Not sv.HasLeakDetector AndAlso Not sv.RoomWithin710mofLD Then
                            If itemClass2 Is Nothing Then itemClass2 = sv
                        Else
                            If itemClass1 Is Nothing Then itemClass1 = sv
                        End If
                    Else
                        If Not sv.HasLeakDetector AndAlso Not sv.RoomWithin710mofLD Then
                            If itemClass0 Is Nothing Then itemClass0 = sv
                        End If
                    End If
                Case R32GraphAreas.AreaC
                    If sv.Room.LowestCheck Then
                        If itemClass5D2 Is Nothing Then itemClass5D2 = sv
                    Else
                        If Not sv.HasLeakDetector AndAlso Not sv.RoomWithin710mofLD Then
                            If itemClass4 Is Nothing Then itemClass4 = sv
                        Else
                            If itemClass3 Is Nothing Then itemClass3 = sv
                        End If
                    End If
            End Select
            If sv.HasLeakDetector = False Then
                Continue For
            End If
            If _tubingSystem.NeedCheckEN378Safety(sv.Room) Then
                If sv.HasLeakDetectorInterface = False OrElse sv.HasLDIFBatteryKit = False Then
                    leakDetectorNoEn378.Add(sv)
                End If
            Else
                If sv.HasLeakDetectorInterface = False Then
                    leakDetectorIFNoEn378.Add(sv)
                End If
            End If
        Next

        ' Every room warning shares description D0063M0419 and type Fs_SvRoom. Slot 5D2 is
        ' Critical and the rest are Warning; slots 2 and 4 share one sub-message, as do slots 1
        ' and 3. Each slot variable is reused to hold the ErrorListItem returned by Add.
        _descStr = _langUty.GetString("D0063M0419")
        If itemClass0 IsNot Nothing Then
            itemClass0 = _tubingSystem.ErrorLists.Add(ErrorListTypeKeys.Fs_SvRoom, _descStr, ErrorLevelKeys.Warning, itemClass0)
            CType(itemClass0, ErrorListItem).SubMessage = _langUty.GetString("D0063M0481")
        End If
        If itemClass2 IsNot Nothing Then
            itemClass2 = _tubingSystem.ErrorLists.Add(ErrorListTypeKeys.Fs_SvRoom, _descStr, ErrorLevelKeys.Warning, itemClass2)
            CType(itemClass2, ErrorListItem).SubMessage = _langUty.GetString("D0063M0482")
        End If
        If itemClass1 IsNot Nothing Then
            itemClass1 = _tubingSystem.ErrorLists.Add(ErrorListTypeKeys.Fs_SvRoom, _descStr, ErrorLevelKeys.Warning, itemClass1)
            CType(itemClass1, ErrorListItem).SubMessage = _langUty.GetString("D0063M0484")
        End If
        If itemClass4 IsNot Nothing Then
            itemClass4 = _tubingSystem.ErrorLists.Add(ErrorListTypeKeys.Fs_SvRoom, _descStr, ErrorLevelKeys.Warning, itemClass4)
            CType(itemClass4, ErrorListItem).SubMessage = _langUty.GetString("D0063M0482")
        End If
        If itemClass3 IsNot Nothing Then
            itemClass3 = _tubingSystem.ErrorLists.Add(ErrorListTypeKeys.Fs_SvRoom, _descStr, ErrorLevelKeys.Warning, itemClass3)
            CType(itemClass3, ErrorListItem).SubMessage = _langUty.GetString("D0063M0484")
        End If
        If itemClass5D2 IsNot Nothing Then
            itemClass5D2 = _tubingSystem.ErrorLists.Add(ErrorListTypeKeys.Fs_SvRoom, _descStr, ErrorLevelKeys.Critical, itemClass5D2)
            CType(itemClass5D2, ErrorListItem).SubMessage = _langUty.GetString("D0063M0466")
        End If
        ' Each detector list gives at most one Critical error, carrying the list's count and
        ' attached to its first item.
        If leakDetectorNoEn378.Any() Then
            _descStr = _langUty.GetString("D0063M0478") + " " + "(x" + leakDetectorNoEn378.Count.ToString() + ")"
            Dim errItem As ErrorListItem = _tubingSystem.ErrorLists.Add(ErrorListTypeKeys.SystemError, _descStr, ErrorLevelKeys.Critical, leakDetectorNoEn378.First())
            _advStr = _langUty.GetString("D0063M0483")
            errItem.SubMessage = _advStr
        End If
        If leakDetectorIFNoEn378.Any() Then
            _descStr = _langUty.GetString("D0063M0478") + " " + "(x" + leakDetectorIFNoEn378.Count.ToString() + ")"
            Dim errItem As ErrorListItem = _tubingSystem.ErrorLists.Add(ErrorListTypeKeys.SystemError, _descStr, ErrorLevelKeys.Critical, leakDetectorIFNoEn378.First())
            _advStr = _langUty.GetString("D0063M0489")
            errItem.SubMessage = _advStr
        End If
    End Sub

    Private Sub ChkPMVRooms()
        ' Kits whose owner indoor unit has no PMVRoom and is not marked unoccupied produce one
        ' combined Critical error with their count, attached to the first kit.
        Dim firstLayerPmv As IEnumerable(Of PmvKit) = _tubingSystem.PMVKits.Where(Function(pmv As PmvKit) pmv.OwnerIndoorUnit.PMVRoom Is Nothing AndAlso pmv.OwnerIndoorUnit.PMVRoomUnoccupied = False)
        Dim itemObj As Object = Nothing

        If firstLayerPmv.Any Then
            itemObj = firstLayerPmv.First
        End If
        If itemObj IsNot Nothing Then
            Dim errorCount As Integer = firstLayerPmv.Count
            _descStr = _langUty.GetString("D0063M0415") + " (x" + errorCount.ToString() + ")"
            Dim errorItem As ErrorListItem = _tubingSystem.ErrorLists.Add(ErrorListTypeKeys.SystemError, _descStr, ErrorLevelKeys.Critical, itemObj)
            _advStr = _langUty.GetString("D0063M0475")
            errorItem.SubMessage = _advStr
        End If

        Dim itemClass0 As Object = Nothing
        Dim itemClass1 As Object = Nothing
        Dim itemClass2 As Object = Nothing
        Dim itemClass3 As Object = Nothing
        Dim itemClass4 As Object = Nothing
        Dim itemClass5 As Object = Nothing
        Dim itemClass5D1 As Object = Nothing
        Dim itemClass5D2 As Object = Nothing

        ' The slots work as in ChkFsSVRooms: the first matching kit wins each slot, and at most
        ' one warning comes from each slot.
        For Each pmv As PmvKit In _tubingSystem.PMVKits.Where(Function(pmvs As PmvKit) pmvs.OwnerIndoorUnit.PMVRoom IsNot Nothing)
            Dim pmvRoom As Room = pmv.OwnerIndoorUnit.PMVRoom
            If pmvRoom Is Nothing Then Continue For
            pmvRoom.RefreshR32Info(_tubingSystem, False, Nothing)

            ' ldExists is true when any indoor unit with a leak detector has a PmvKit whose
            ' owner's PMVRoom is this room.
            Dim ldExists As Boolean = _tubingSystem.IndoorUnits.Where(Function(iu As IndoorUnit) iu.PmvKit IsNot Nothing AndAlso iu.HasLeakDetector AndAlso iu.PmvKit.OwnerIndoorUnit.PMVRoom Is pmvRoom).Any()

            ' In AreaB and in non-lowest AreaC rooms, a matching leak detector comes first, then a
            ' leak detector interface in the same PMV room suppresses any warning, and otherwise
            ' the no-detector slot is filled. For a lowest AreaC room, interfaces are not
            ' consulted: the kit goes to slot 5 when ldExists is true and to slot 5D2 otherwise.
            Select Case pmvRoom.R32Information.GraphArea
                Case R32GraphAreas.AreaB
                    If pmvRoom.LowestCheck OrElse pmvRoom.MoveRestricted Then
                        If ldExists Then
                            If itemClass1 Is Nothing Then itemClass1 = pmv
                        ElseIf _tubingSystem.LeakDetectorIFs.Any(Function(ldif As LeakDetectorIF) ldif.OwnerIndoorUnit.PMVRoom Is pmvRoom) Then
                            ' Continue For skips only this kit; later kits in other rooms can
                            ' still fill the slots.
                            Continue For
                        ElseIf itemClass2 Is Nothing Then
                            itemClass2 = pmv
                        End If
                    Else
                        If ldExists Then
                            If itemClass3 Is Nothing Then itemClass3 = pmv
                        ElseIf _tubingSystem.LeakDetectorIFs.Any(Function(ldif As LeakDetectorIF) ldif.OwnerIndoorUnit.PMVRoom Is pmvRoom) Then
                            Continue For
                        ElseIf itemClass0 Is Nothing Then
                            itemClass0 = pmv
                        End If
                    End If
                Case R32GraphAreas.AreaC
                    If pmvRoom.LowestCheck Then
                        If ldExists Then
                            If itemClass5 Is Nothing Then itemClass5 = pmv
                        ElseIf itemClass5D2 Is Nothing Then
                            itemClass5D2 = pmv
                        End If
                    Else
                        If ldExists Then
                            If itemClass4 Is Nothing Then itemClass4 = pmv
                        ElseIf _tubingSystem.LeakDetectorIFs.Any(Function(ldif As LeakDetectorIF) ldif.OwnerIndoorUnit.PMVRoom Is pmvRoom) Then
                            Continue For
                        ElseIf itemClass5D1 Is Nothing Then
                            itemClass5D1 = pmv
                        End If
                    End If
                Case Else
            End Select
        Next

        ' Slots 5D2 and 5 are Critical and the rest are Warning. Slots 2 and 5D1 share one
        ' sub-message, slots 1 and 4 share another, and slots 5D2 and 5 share the same D0063M0466
        ' text used for flow selector and shutoff valve rooms.
        _descStr = _langUty.GetString("D0063M0419")
        If itemClass0 IsNot Nothing Then
            itemClass0 = _tubingSystem.ErrorLists.Add(ErrorListTypeKeys.Fs_SvRoom, _descStr, ErrorLevelKeys.Warning, itemClass0)

            CType(itemClass0, ErrorListItem).SubMessage = _langUty.GetString("D0063M0464")
        End If
        If itemClass2 IsNot Nothing Then
            itemClass2 = _tubingSystem.ErrorLists.Add(ErrorListTypeKeys.Fs_SvRoom, _descStr, ErrorLevelKeys.Warning, itemClass2)
            CType(itemClass2, ErrorListItem).SubMessage = _langUty.GetString("D0063M0465")
        End If
        If itemClass5D1 IsNot Nothing Then
            itemClass5D1 = _tubingSystem.ErrorLists.Add(ErrorListTypeKeys.Fs_SvRoom, _descStr, ErrorLevelKeys.Warning, itemClass5D1)
            CType(itemClass5D1, ErrorListItem).SubMessage = _langUty.GetString("D0063M0465")
        End If
        If itemClass5D2 IsNot Nothing Then
            itemClass5D2 = _tubingSystem.ErrorLists.Add(ErrorListTypeKeys.Fs_SvRoom, _descStr, ErrorLevelKeys.Critical, itemClass5D2)
            CType(itemClass5D2, ErrorListItem).SubMessage = _langUty.GetString("D0063M0466")
        End If
        If itemClass3 IsNot Nothing Then
            itemClass3 = _tubingSystem.ErrorLists.Add(ErrorListTypeKeys.Fs_SvRoom, _descStr, ErrorLevelKeys.Warning, itemClass3)
            CType(itemClass3, ErrorListItem).SubMessage = _langUty.GetString("D0063M0473")
        End If
        If itemClass1 IsNot Nothing Then
            itemClass1 = _tubingSystem.ErrorLists.Add(ErrorListTypeKeys.Fs_SvRoom, _descStr, ErrorLevelKeys.Warning, itemClass1)
            CType(itemClass1, ErrorListItem).SubMessage = _langUty.GetString("D0063M0474")
        End If
        If itemClass4 IsNot Nothing Then
            itemClass4 = _tubingSystem.ErrorLists.Add(ErrorListTypeKeys.Fs_SvRoom, _descStr, ErrorLevelKeys.Warning, itemClass4)
            CType(itemClass4, ErrorListItem).SubMessage = _langUty.GetString("D0063M0474")
        End If

        If itemClass5 IsNot Nothing Then
            itemClass5 = _tubingSystem.ErrorLists.Add(ErrorListTypeKeys.Fs_SvRoom, _descStr, ErrorLevelKeys.Critical, itemClass5)
            CType(itemClass5, ErrorListItem).SubMessage = _langUty.GetString("D0063M0466")
        End If
    End Sub

#End Region 'Private Method

End Class
