' Runs R32 refrigerant safety checks on one tubing system and records each finding in the system's
' ErrorLists. It checks leak detector interfaces for battery kits, rooms and ventilation, compares
' each room's refrigerant density with a limit taken from the check results, and compares the tube
' length below each flow selector and shutoff valve with a limit length computed for each room it
' serves. The constructor fills _results, _unitSet and _langUty, and the check methods read them,
' so an instance must be built before any check runs. _descStr and _advStr are scratch strings
' that are overwritten before each error entry is added.
Imports System.Xml.Serialization
Imports VALVIRIO.GeneralUtility
Imports VALVIRIO.DrawingObjects
Imports VALVIRIO.SystemDrawing.Model.GlobalModule
Imports VALVIRIO.SystemDrawing.Model.GlobalModule.CollectionExtenstions
Imports VALVIRIO.SystemDrawing.Model.pb.SystemSetting
Imports Belnedex.Unit
Imports VALVIRIO.UnitsConverting
Imports VALVIRIO.SystemDrawing.Model.GlobalModule.CalcR32RefrigerantInfo
Imports C1.Win.C1FlexGrid
Imports System.ComponentModel
Imports VALVIRIO.GeneralUtility.LoggingUtility
Imports System.Text
Imports System
Imports System.Collections.Generic
Imports System.Linq
Imports C1.C1Excel
Imports VALVIRIO.SystemDrawing.Model.CalcLimitItem


Partial Public Class TubingSystemErrorCheck

    Private _isNewSystem As Boolean = False

    ''' <summary>
    ''' Holds the main text of the error entry being built, so after a check it keeps only the last
    ''' message written.
    ''' </summary>
    Private _descStr As String = ""
    ''' <summary>
    ''' Holds the sub-message text that CheckFsSv_DownLength builds before assigning it to an error
    ''' entry.
    ''' </summary>
    Private _advStr As String = ""

    Private _refrigerantType As RefrigerantTypeKeys = RefrigerantTypeKeys.None

    Private _twoCapacityRatio As Boolean = False

    ''' <summary>
    ''' Backing field for isErrorCentralControl; when it is True, IsReportError returns True
    ''' whatever the check results say.
    ''' </summary>
    Private _isErrorCentralControl As Boolean

    ''' <summary>
    ''' Skips interfaces in announcement mode and sorts the rest into two lists: no battery kit
    ''' (only when EN378 applies) and no room. It also keeps the first interface found for each of
    ''' three ventilation cases. Each list produces at most one error that carries a count, and each
    ''' ventilation case produces at most one entry, attached to the first matching interface.
    ''' </summary>
    Private Sub ChkLeakDetectorIFRooms()
        Dim leakDetectorIFsWithoutBK As New List(Of LeakDetectorIF)
        Dim noRoomLeakDetectorIFs As New List(Of LeakDetectorIF)

        ' Each of these is assigned only while still Nothing, so later matches never replace the
        ' first one and each case yields at most one entry.
        Dim leakDetectorIFNoVentilations As LeakDetectorIF = Nothing
        Dim leakDetectorIFNoVentilationsRoom41 As LeakDetectorIF = Nothing
        Dim leakDetectorIFNoVentilationsRoom41Lowest As LeakDetectorIF = Nothing

        For Each ldif As LeakDetectorIF In _tubingSystem.LeakDetectorIFs
            If ldif.IsAnnouncementMode = False Then
                If _tubingSystem.LegislCompEN378 Then
                    If ldif.HasBatteryKit = False Then
                        leakDetectorIFsWithoutBK.Add(ldif)
                    End If
                End If

                ' An interface with no room but marked RoomUnoccupied falls through both branches,
                ' so it gets neither the no-room error nor any ventilation check.
                If ldif.Room Is Nothing AndAlso ldif.RoomUnoccupied = False Then
                    noRoomLeakDetectorIFs.Add(ldif)
                ElseIf ldif.Room IsNot Nothing Then
                    Dim room As Room = ldif.Room

                    'W32 EU range check G8
                    room.RefreshR32Info(_tubingSystem, False, Nothing)

                    ' RefreshR32Info runs just before this, so GraphArea reflects the current
                    ' system. Area B records an interface only when the room is lowest or
                    ' movement-restricted and the interface has no ventilation. Area C records
                    ' lowest rooms even when ventilation is present, and other area C rooms only
                    ' when ventilation is missing. Any other area records nothing.
                    Select Case room.R32Information.GraphArea
                        Case R32GraphAreas.AreaB
                            If room.LowestCheck = True OrElse room.MoveRestricted = True Then
                                If ldif.HasVentilation = False AndAlso leakDetectorIFNoVentilations Is Nothing Then
                                    leakDetectorIFNoVentilations = ldif
                                End If
                            End If

                        Case R32GraphAreas.AreaC
                            If room.LowestCheck = True Then
                                If leakDetectorIFNoVentilationsRoom41Lowest Is Nothing Then
                                    leakDetectorIFNoVentilationsRoom41Lowest = ldif
                                End If
                            Else
                                If ldif.HasVentilation = False AndAlso leakDetectorIFNoVentilationsRoom41 Is Nothing Then
                                    leakDetectorIFNoVentilationsRoom41 = ldif
                                End If
                            End If
                    End Select

                End If
            End If
        Next

        ' The count is appended to the text, so three interfaces without a kit give a message
        ' ending in " (x3)". The entry points at the first of them.
        If leakDetectorIFsWithoutBK.Any = True Then
            _descStr = _langUty.GetString("D0063M0478") & " (x" & leakDetectorIFsWithoutBK.Count.ToString & ")"
            _tubingSystem.ErrorLists.Add(ErrorListTypeKeys.SystemError, _descStr, ErrorLevelKeys.Critical,
                                         leakDetectorIFsWithoutBK.First).SubMessage = _langUty.GetString("D0063M0480")
        End If

        If noRoomLeakDetectorIFs.Any() = True Then
            _descStr = _langUty.GetString("D0063M0415") & " (x" & noRoomLeakDetectorIFs.Count.ToString & ")"
            _tubingSystem.ErrorLists.Add(ErrorListTypeKeys.SystemError, _descStr, ErrorLevelKeys.Critical,
                                         noRoomLeakDetectorIFs.First).SubMessage = _langUty.GetString("D0063M0476")
        End If


        'W32 EU range check G9
        _descStr = _langUty.GetString("D0063M0419")
        ' All three ventilation entries share the text set just above. The lowest area C case is
        ' raised as Critical with its own sub-message, while the other two are Warnings.
        If leakDetectorIFNoVentilations IsNot Nothing Then
            _tubingSystem.ErrorLists.Add(ErrorListTypeKeys.Fs_SvRoom, _descStr, ErrorLevelKeys.Warning,
                                         leakDetectorIFNoVentilations).SubMessage = _langUty.GetString("D0063M0465")
        End If

        If leakDetectorIFNoVentilationsRoom41 IsNot Nothing Then
            _tubingSystem.ErrorLists.Add(ErrorListTypeKeys.Fs_SvRoom, _descStr, ErrorLevelKeys.Warning,
                                         leakDetectorIFNoVentilationsRoom41).SubMessage = _langUty.GetString("D0063M0465")
        End If

        If leakDetectorIFNoVentilationsRoom41Lowest IsNot Nothing Then
            _tubingSystem.ErrorLists.Add(ErrorListTypeKeys.Fs_SvRoom, _descStr, ErrorLevelKeys.Critical,
                                         leakDetectorIFNoVentilationsRoom41Lowest).SubMessage = _langUty.GetString("D0063M0466")
        End If
    End Sub

    ''' <summary>
    ''' Runs only when check item 1038 exists; its Limit is the density ceiling. Each eligible
    ''' room's density is the system's additional charge divided by the volume from
    ''' GetRoomDensityCalcVolume. For example, a charge of 5.2 over a volume of 40 gives 0.130,
    ''' which exceeds a limit of 0.12 and adds one Critical entry for that room.
    ''' </summary>
    Private Sub ChkR32LimitDensity()
        Dim csItem_Density As New SystemCheckList.CheckItem

        ' R32の使用量制限(EU) チェック
        If _results.GetItemByItemKey(1038, csItem_Density) Then
            Dim limitValue As Decimal = csItem_Density.Limit
            ' The same system-wide charge is divided by every room's volume, so the smallest
            ' qualifying room gives the highest density.
            Dim refValue As Decimal = _tubingSystem.AdditionalChargeAmount(True)

            For Each room In _tubingSystem.Rooms
                ' Rooms opted out through ExcludeLimitDencity, or judged not to need the check by
                ' IsCheckRoomLimitDencity, are skipped.
                If room.ExcludeLimitDencity = False AndAlso IsCheckRoomLimitDencity(room) Then
                    Dim roomVolume As Double = CalcR32RefrigerantInfo.GetRoomDensityCalcVolume(CDbl(room.Area), CDbl(room.Volume))

                    ' A zero or negative volume skips the room and keeps the division from running
                    ' on zero.
                    If roomVolume > 0 Then
                        Dim roomDensity As Decimal = Math.Round(CDbl(refValue) / roomVolume, 3, MidpointRounding.AwayFromZero)
                        ' North America keeps four decimals, which matches the "0.0000" format
                        ' used below when the value is shown unconverted.
                        If (GetBuildRegionKey = FirstRegionKeys.NorthAmerica) Then
                            roomDensity = Math.Round(CDbl(refValue) / roomVolume, 4, MidpointRounding.AwayFromZero)
                        End If

                        ' The comparison is strict, so a density exactly equal to the limit
                        ' passes.
                        If roomDensity > limitValue Then
                            _descStr = ReplaceErrorText(_langUty.GetString("D0063M0470"), room.RoomName, "", "")
                            ' The entry has no attached object, so it belongs to the system rather
                            ' than a component, and the room name is substituted into its text.
                            Dim ei = _tubingSystem.ErrorLists.Add(ErrorListTypeKeys.SystemInforMation, _descStr, ErrorLevelKeys.Critical, Nothing)
                            Dim baseStr = _langUty.GetString("D0063M0471")
                            Dim roomDensityStr As String = ""
                            Dim limitValueStr As String = ""
                            'NA Ch12319
                            If GlobalModule.GetBuildRegionKey = GlobalModule.FirstRegionKeys.NorthAmerica Then
                                ' In North America the value is converted only when the display is
                                ' metric; elsewhere it is converted only when the display is not
                                ' metric. Values shown in metric use three decimals and the others
                                ' use four.
                                If _unitSet.IsDensityMetric = True Then
                                    roomDensityStr = ConvertValue.DensityLbFeet_to_Kgmeter(roomDensity).ToString("0.000")
                                    limitValueStr = ConvertValue.DensityLbFeet_to_Kgmeter(limitValue).ToString("0.000")
                                Else
                                    roomDensityStr = roomDensity.ToString("0.0000")
                                    limitValueStr = limitValue.ToString("0.0000")
                                End If
                            Else
                                If _unitSet.IsDensityMetric = True Then
                                    roomDensityStr = roomDensity.ToString("0.000")
                                    limitValueStr = limitValue.ToString("0.000")
                                Else
                                    roomDensityStr = ConvertValue.DensityKgmeter_to_LbFeet(roomDensity).ToString("0.0000")
                                    limitValueStr = ConvertValue.DensityKgmeter_to_LbFeet(limitValue).ToString("0.0000")
                                End If
                            End If


                            ' The same unit text follows both the measured density and the limit
                            ' in the sub-message.
                            Dim uniStr = _unitSet.LimitDensityUnit

                            ei.SubMessage = ReplaceErrorText(baseStr, roomDensityStr & uniStr, limitValueStr & uniStr, "")

                        End If
                    End If
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Does nothing when the system has no master outdoor unit. For each flow selector, then each
    ''' shutoff valve, it measures the tube length below it, the cooling horsepower of the indoor
    ''' units below it, their smallest R32 coefficient and the distinct rooms they occupy. It then
    ''' computes a limit length for each room with CalcR32DlLimitLength. A room that fails gets
    ''' FsSvLengthError and, where it can be found, the area at which the limit would be met. One
    ''' error entry is raised per distinct failing limit value.
    ''' </summary>
    Private Sub CheckFsSv_DownLength()
        Dim fsoutdoor = _tubingSystem.GetSystemOuMaster
        If Not fsoutdoor Is Nothing Then
            ' The side-discharge flag comes from a case-insensitive search for "side" in the
            ' outdoor unit's image name and is passed to every limit calculation below.
            Dim issidedischarge As Boolean = fsoutdoor.PropertyImageName.ToLower.Contains("side")

            ' Keyed by limit length, so each distinct failing limit raises one error, attached to
            ' the first component that produced it. Entries come out in ascending order, so a zero
            ' limit is reported first.
            Dim dic_LimitLengths As New SortedList(Of Decimal, Object)
            ' Rooms whose limit came out as zero; after both loops their FsSvErrorArea is reset to
            ' 0.
            Dim room_MasterDivisionEqNothings As New List(Of Room)
            For Each fs In _tubingSystem.FlowSelectors

                Dim topFs2Down As Decimal = 0
                Dim capacity As Decimal = 0
                ' The 999 starting value is only a seed for Math.Min. It survives only when no
                ' indoor unit below has a MasterDivision, and then no room is collected either, so
                ' it never reaches the limit calculation.
                Dim minCalcCoef As Decimal = 999

                Dim isMasterFlag As Boolean = False
                Dim isIndivisual As Boolean = False

                topFs2Down = _tubingSystem.Connection.GetBottomConnectedTubeLength(fs, False, Nothing, Nothing)
                capacity = _tubingSystem.Connection.GetBottomConnectedIndoorUnitsCapacity(fs, CapacityKinds.ByHorsePower, CoolHeatKeys.冷房, Nothing)

                Dim roomNotDuplicatedListForFs As New List(Of Room)

                For Each indoor In _tubingSystem.Connection.GetBottomConnectedIndoorUnits(fs, Nothing)
                    ' Indoor units without a MasterDivision add neither a coefficient nor a room.
                    If indoor.MasterDivision IsNot Nothing Then
                        Dim calcCoef = indoor.MasterDivision.R32Coef
                        If Not indoor.Room Is Nothing Then
                            If Not roomNotDuplicatedListForFs.Contains(indoor.Room) Then
                                roomNotDuplicatedListForFs.Add(indoor.Room)
                                ' Flags are set only the first time a room is seen, and they build
                                ' up over all rooms under this selector. A multi master sets the
                                ' master flag without looking at the room's R32Safety. Otherwise
                                ' Individual sets isIndivisual and PumpDown sets isMasterFlag, and
                                ' either flag then affects the limit for every room under the
                                ' selector.
                                If fs.Master Is Nothing = False AndAlso fs.Master.IsMulti Then
                                    isMasterFlag = True
                                Else
                                    Select Case indoor.Room.R32Safety
                                        Case R32SafetyMeasurements.Individual
                                            isIndivisual = True
                                        Case R32SafetyMeasurements.PumpDown
                                            isMasterFlag = True
                                    End Select
                                End If
                            End If
                            ' The positive checks keep the division off zero. When volume per area
                            ' exceeds R32CoefGG104, that value replaces the coefficient. For
                            ' example, volume 75 over area 25 gives 3, so a GG104 of 2.5 becomes
                            ' the coefficient.
                            If indoor.Room.Volume > 0 AndAlso indoor.Room.Area > 0 Then
                                If indoor.Room.Volume / indoor.Room.Area > indoor.MasterDivision.R32CoefGG104 Then
                                    calcCoef = indoor.MasterDivision.R32CoefGG104
                                End If
                            End If
                        End If
                        ' Taken over every indoor unit below, so one low coefficient governs the
                        ' limit of every room under this selector.
                        minCalcCoef = Math.Min(minCalcCoef, calcCoef)
                    End If
                Next

                ' A zero minimum coefficient skips all rooms under this selector.
                If minCalcCoef <> 0 Then
                    If roomNotDuplicatedListForFs.Count <> 0 Then
                        For Each rm In roomNotDuplicatedListForFs
                            Dim CalcLengthToGrayLmt As Boolean = False
                            Dim GrayLmtLength As Decimal = 0
                            ' Each room's limit uses its own area but shares the selector's
                            ' capacity, coefficient and flags. CalcLengthToGrayLmt and
                            ' GrayLmtLength are read after this call.
                            Dim LimitLength As Decimal = CalcR32DlLimitLength(fs, Nothing, isMasterFlag, capacity, minCalcCoef, rm.Area, issidedischarge, CalcLengthToGrayLmt, GrayLmtLength)
                            ' When rooms under this selector have both individual and pump-down
                            ' measures, the limit is computed again with the master flag off and
                            ' the smaller result is kept. The gray values come from whichever call
                            ' gave the smaller limit. For example, 12 with the flag and 9 without
                            ' keeps 9 and the second call's gray values.
                            If isIndivisual = True Then
                                If isMasterFlag = True Then
                                    Dim pCalcLengthToGrayLmt As Boolean = False
                                    Dim pGrayLmtLength As Decimal = 0
                                    Dim pLimitLength = CalcR32DlLimitLength(fs, Nothing, False, capacity, minCalcCoef, rm.Area, issidedischarge, pCalcLengthToGrayLmt, pGrayLmtLength)
                                    If pLimitLength < LimitLength Then
                                        CalcLengthToGrayLmt = pCalcLengthToGrayLmt
                                        GrayLmtLength = pGrayLmtLength
                                    End If
                                    LimitLength = Math.Min(LimitLength, pLimitLength)

                                End If
                            End If
                            ' Stored whether the room passes or fails, so a room under both a
                            ' selector and a valve ends with the value from the valve loop.
                            rm.R32Information.LimitLength = LimitLength

                            ' A zero limit counts as a failure even when the measured length is
                            ' also zero.
                            If LimitLength = 0 OrElse topFs2Down > LimitLength Then
                                If Not dic_LimitLengths.ContainsKey(LimitLength) Then
                                    dic_LimitLengths.Add(LimitLength, fs)
                                End If
                                rm.FsSvLengthError = True

                                ' When the measured length is below the gray limit length and the
                                ' gray flag is False, the area grows by 1 until the limit reaches
                                ' the measured length. For example, area 20 with limit 4 and
                                ' length 5 may first succeed at 23. The Max keeps the largest area
                                ' required by any component, and the loop also stops once chkFlg
                                ' comes back True.
                                If (topFs2Down < GrayLmtLength AndAlso CalcLengthToGrayLmt = False) Then
                                    Dim chkFsarea = rm.Area
                                    Dim chkFlg As Boolean
                                    Do
                                        chkFsarea = chkFsarea + 1
                                        chkFlg = False
                                        Dim chkGrayLength As Decimal = 0
                                        If CalcR32DlLimitLength(fs, Nothing, isMasterFlag, capacity, minCalcCoef, chkFsarea, issidedischarge, chkFlg, chkGrayLength) >= topFs2Down Then
                                            rm.FsSvErrorArea = Math.Max(rm.FsSvErrorArea, chkFsarea)
                                            Exit Do
                                        End If
                                    Loop Until chkFlg = True

                                End If

                                If LimitLength = 0 Then
                                    room_MasterDivisionEqNothings.Add(rm)
                                End If

                            ElseIf topFs2Down <= LimitLength Then
                                For lp As Integer = rm.Area To 0 Step -1
                                    Dim lpFlg As Boolean = False
                                    Dim lpGrayLength As Decimal = 0
                                    If CalcR32DlLimitLength(fs, Nothing, isMasterFlag, capacity, minCalcCoef, lp, issidedischarge, lpFlg, lpGrayLength) < topFs2Down Then
                                        rm.FsSvErrorArea = Math.Max(rm.FsSvErrorArea, lp + 1)
                                        Exit For
                                    End If
                                Next
                            End If

                        Next

                    End If

                End If

            Next

            ' Mirrors the flow selector loop, except that there is no multi-master check: every
            ' room's R32Safety sets the flags, and the valve is passed as the second argument to
            ' the limit calculation.
            For Each sv In _tubingSystem.ShutoffValves
                Dim topSv2Down As Decimal = 0
                Dim capacity As Decimal = 0
                Dim minCalcCoef As Decimal = 999

                Dim isMasterFlag As Boolean = False
                Dim isIndivisual As Boolean = False

                topSv2Down = _tubingSystem.Connection.GetBottomConnectedTubeLength(sv, False, Nothing, Nothing)

                capacity = _tubingSystem.Connection.GetBottomConnectedIndoorUnitsCapacity(sv, CapacityKinds.ByHorsePower, CoolHeatKeys.冷房, Nothing)

                Dim roomNotDuplicatedListForSV As New List(Of Room)
                For Each indoor In _tubingSystem.Connection.GetBottomConnectedIndoorUnits(sv, Nothing)
                    If Not indoor.MasterDivision Is Nothing Then
                        Dim calcCoef = indoor.MasterDivision.R32Coef
                        If Not indoor.Room Is Nothing Then
                            If Not roomNotDuplicatedListForSV.Contains(indoor.Room) Then
                                roomNotDuplicatedListForSV.Add(indoor.Room)
                                Select Case indoor.Room.R32Safety
                                    Case R32SafetyMeasurements.Individual
                                        isIndivisual = True
                                    Case R32SafetyMeasurements.PumpDown
                                        isMasterFlag = True
                                End Select
                            End If
                            If indoor.Room.Volume > 0 AndAlso indoor.Room.Area > 0 Then
                                If indoor.Room.Volume / indoor.Room.Area > indoor.MasterDivision.R32CoefGG104 Then
                                    calcCoef = indoor.MasterDivision.R32CoefGG104
                                End If
                            End If
                        End If
                        minCalcCoef = Math.Min(minCalcCoef, calcCoef)
                    End If
                Next

                If minCalcCoef <> 0 Then
                    If roomNotDuplicatedListForSV.Count <> 0 Then
                        For Each rm In roomNotDuplicatedListForSV
                            Dim CalcLengthToGrayLmt As Boolean = False
                            Dim GrayLmtLength As Decimal = 0

                            Dim LimitLength As Decimal = CalcR32DlLimitLength(Nothing, sv, isMasterFlag, capacity, minCalcCoef, rm.Area, issidedischarge, CalcLengthToGrayLmt, GrayLmtLength)
                            ' As with the selectors, a mix of individual and pump-down rooms keeps
                            ' the smaller of the two limits, together with that calculation's gray
                            ' values.
                            If isIndivisual = True Then
                                If isMasterFlag = True Then
                                    Dim pCalcLengthToGrayLmt As Boolean = False
                                    Dim pGrayLmtLength As Decimal = 0
                                    Dim pLimitLength = CalcR32DlLimitLength(Nothing, sv, False, capacity, minCalcCoef, rm.Area, issidedischarge, pCalcLengthToGrayLmt, pGrayLmtLength)
                                    If pLimitLength < LimitLength Then
                                        CalcLengthToGrayLmt = pCalcLengthToGrayLmt
                                        GrayLmtLength = pGrayLmtLength
                                    End If
                                    LimitLength = Math.Min(LimitLength, pLimitLength)
                                End If
                            End If

                            rm.R32Information.LimitLength = LimitLength

                            ' The same failure rule as for selectors: a zero limit or a longer
                            ' measured length marks the room and records the limit value once.
                            If LimitLength = 0 OrElse topSv2Down > LimitLength Then
                                If Not dic_LimitLengths.ContainsKey(LimitLength) Then
                                    dic_LimitLengths.Add(LimitLength, sv)
                                End If
                                rm.FsSvLengthError = True
                                ' Searches upward for the area at which the limit first reaches
                                ' the measured length, stopping early when chkflg comes back True.
                                If topSv2Down < GrayLmtLength AndAlso CalcLengthToGrayLmt = False Then
                                    Dim chkarea = rm.Area
                                    Dim chkflg As Boolean
                                    Do
                                        chkarea = chkarea + 1
                                        chkflg = False
                                        Dim chkGrayLength As Decimal = 0
                                        If CalcR32DlLimitLength(Nothing, sv, isMasterFlag, capacity, minCalcCoef, chkarea, issidedischarge, chkflg, chkGrayLength) >= topSv2Down Then
                                            rm.FsSvErrorArea = Math.Max(rm.FsSvErrorArea, chkarea)
                                            Exit Do
                                        End If
                                    Loop Until chkflg = True

                                End If
                                If LimitLength = 0 Then
                                    room_MasterDivisionEqNothings.Add(rm)
                                End If

                            ElseIf topSv2Down <= LimitLength Then
                                For lp As Integer = rm.Area To 0 Step -1
                                    Dim lpFlg As Boolean = False
                                    Dim lpGrayLength As Decimal = 0
                                    If CalcR32DlLimitLength(Nothing, sv, isMasterFlag, capacity, minCalcCoef, lp, issidedischarge, lpFlg, lpGrayLength) < topSv2Down Then
                                        rm.FsSvErrorArea = Math.Max(rm.FsSvErrorArea, lp + 1)
                                        Exit For
                                    End If
                                Next
                            End If
                        Next
                    End If
                End If
            Next

            ' Runs after both loops, so a room with a zero limit ends with FsSvErrorArea 0 even if
            ' another component had set a larger value.
            For Each rm In room_MasterDivisionEqNothings
                rm.FsSvErrorArea = 0
            Next

            ' Every entry shares the same main text. A zero limit gets a fixed sub-message, and
            ' any other limit is converted from base units to the user's length unit, with unit
            ' text, and formatted into its sub-message.
            For Each kvp In dic_LimitLengths
                If kvp.Key = 0 Then
                    _descStr = _langUty.GetString("D0063M0427")
                    Dim ei = _tubingSystem.ErrorLists.Add(ErrorListTypeKeys.SystemError, _descStr, ErrorLevelKeys.Critical, kvp.Value)
                    _advStr = _langUty.GetString("D0063M0429")
                    ei.SubMessage = _advStr
                Else
                    _descStr = _langUty.GetString("D0063M0427")
                    Dim ei = _tubingSystem.ErrorLists.Add(ErrorListTypeKeys.SystemError, _descStr, ErrorLevelKeys.Critical, kvp.Value)
                    _advStr = String.Format(_langUty.GetString("D0063M0428"), _tubingSystem.Document.UnitSetting.BaseUnitToUnitWithUnitText(GlobalModule.PhysicalUnitType.Length, kvp.Key, False, False))
                    ei.SubMessage = _advStr
                End If

            Next
        End If
    End Sub

    ''' <summary>
    ''' Returns True when the density check applies to the room. Rooms that need the EN378 safety
    ''' check and contain an indoor unit, flow selector or shutoff valve are checked only if one of
    ''' those components has RoomWithin710mofLD False and lacks a leak detector, an interface or a
    ''' battery kit. Rooms with no such components, or that do not need the EN378 check, return
    ''' True.
    ''' </summary>
    Private Function IsCheckRoomLimitDencity(room As Room) As Boolean
        If room.ExcludeLimitDencity Then
            Return False
        End If

        If _tubingSystem.NeedCheckEN378Safety(room) Then
            ' Matching uses Is, so a component counts only when it holds this exact Room instance.
            Dim includeIndoorUnits = _tubingSystem.IndoorUnits.Where(Function(iu) iu.Room Is room)
            Dim includeFSs = _tubingSystem.FlowSelectors.Where(Function(fs) fs.Room Is room)
            Dim includeSVs = _tubingSystem.ShutoffValves.Where(Function(sv) sv.Room Is room)

            If includeIndoorUnits.Any() OrElse includeFSs.Any() OrElse includeSVs.Any() Then
                ' Indoor units are judged by HasBatteryKit, while flow selectors and shutoff
                ' valves use HasLDIFBatteryKit.
                If includeIndoorUnits.Any(Function(iu) iu.RoomWithin710mofLD = False AndAlso (iu.HasLeakDetector = False OrElse iu.HasLeakDetectorInterface = False OrElse iu.HasBatteryKit = False)) Then
                    Return True
                End If

                If includeFSs.Any(Function(fs) fs.RoomWithin710mofLD = False AndAlso (fs.HasLeakDetector = False OrElse fs.HasLeakDetectorInterface = False OrElse fs.HasLDIFBatteryKit = False)) Then
                    Return True
                End If

                If includeSVs.Any(Function(sv) sv.RoomWithin710mofLD = False AndAlso (sv.HasLeakDetector = False OrElse sv.HasLeakDetectorInterface = False OrElse sv.HasLDIFBatteryKit = False)) Then
                    Return True
                End If

                Return False
            End If
        End If

        Return True
    End Function

    ''' <summary>
    ''' Returns the check list created in the constructor; the same instance is handed out on every
    ''' call.
    ''' </summary>
    Public ReadOnly Property Results As SystemCheckList
        Get
            Return _results
        End Get
    End Property

    Public Property isErrorCentralControl As Boolean
        Get
            Return _isErrorCentralControl
        End Get
        Set(value As Boolean)
            _isErrorCentralControl = value
        End Set
    End Property

    ''' <summary>
    ''' True when item 1001 is in error and its IsNotErrorWithMargin flag is off; the central
    ''' control flag forces True. A missing item 1001 gives False unless that flag is set.
    ''' </summary>
    Public ReadOnly Property IsReportError As Boolean
        Get
            Dim result As Boolean = False
            Dim csItem As New SystemCheckList.CheckItem
            If _results.GetItemByItemKey(1001, csItem) Then
                result = csItem.IsError And Not csItem.IsNotErrorWithMargin
            End If
            If isErrorCentralControl Then
                result = True
            End If
            Return result
        End Get
    End Property

    ''' <summary>
    ''' For systems whose Text is not one of the three exact names, the result is item 1001's
    ''' IsError, ignoring margin. For those three names, it is True as soon as any entry in
    ''' ErrorLists is Critical.
    ''' </summary>
    Public ReadOnly Property isTotalError As Boolean
        Get
            Dim result As Boolean = False
            If _tubingSystem.Text <> "Central Controls" AndAlso _tubingSystem.Text <> "ERV" AndAlso _tubingSystem.Text <> "Ventilators" Then
                Dim csItem As New SystemCheckList.CheckItem
                If _results.GetItemByItemKey(1001, csItem) Then
                    result = csItem.IsError
                End If
            Else
                For Each errItem As ErrorListItem In _tubingSystem.ErrorLists
                    If errItem.ErrorLevel = ErrorLevelKeys.Critical Then
                        result = True
                        Exit For
                    End If
                Next
            End If
            Return result
        End Get
    End Property

    ''' <summary>
    ''' Falls back to True when the system, its owner collection or that collection's document is
    ''' missing; otherwise it returns the document's IsPipingRuleChecked.
    ''' </summary>
    Private ReadOnly Property PipingRuleCheck As Boolean
        Get
            If _tubingSystem Is Nothing Then
                Return True
            ElseIf _tubingSystem.OwnerCollection Is Nothing Then
                Return True
            ElseIf _tubingSystem.OwnerCollection.Document Is Nothing Then
                Return True
            Else
                Return _tubingSystem.OwnerCollection.Document.IsPipingRuleChecked
            End If
        End Get
    End Property

    ''' <summary>
    ''' ts and ts.Document are dereferenced here, so neither may be Nothing. The result lists and
    ''' saved-value dictionary are created fresh, so each instance starts empty, and MakeSysDic runs
    ''' last, after every field it might use is set.
    ''' </summary>
    Public Sub New(ts As TubingSystem)
        _tubingSystem = ts
        _results = New SystemCheckList
        _results_SaveLimitItems = New SystemCheckList
        _savedValues = New Dictionary(Of Integer, Decimal)
        _unitSet = _tubingSystem.Document.UnitSetting
        _langUty = MultiLanguageUtility.ResourceUtility.GetInstance()
        MakeSysDic()
    End Sub

End Class
