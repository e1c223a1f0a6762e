' Works out Flex Air limits for the tubing system: a minimum and a maximum airflow value and a
' maximum count of connectable indoor units. Each public method picks the master outdoor unit,
' returns -1 when the system is neither Flex Air nor mixed Flex Air U series, and then branches on
' SystemDivisionKey, with -1 also left for any key not matched. Some branches use fixed numbers.
' Others first resolve cooling temperature limits (defaults, then system division overrides, then
' master overrides). They then ask GetFlexAirAreaODB_IDB and GetFlexAirAreaODB_IWB to place each
' indoor unit's design temperatures in a band index, turn each index into a value through the
' unit's condition range, and keep the smallest value across all units. Every method reads the
' shared _tubingSystem, and the two helpers also use _unitSet for temperature unit conversion.
Option Explicit On
Imports System.Resources
Imports C1.Win.C1Command
Imports C1.Win.C1FlexGrid
Imports C1.Win.C1List
Imports Belnedex.DrawingObjects

Partial Public Class TubingSystemErrorCheck

#Region "Flex Air"
    ''' <summary>
    ''' 風量変更　風量MIN
    ''' </summary>
    Public Function GetFlexAirCapacityMin() As Decimal
        ' -1 means no limit was set; it is returned as is for non-Flex Air systems and for
        ' division keys none of the branches match.
        Dim minAirFlow As Decimal = -1
        Dim sysDiv As FixedSystemDivision = Nothing
        If _tubingSystem.SystemDivision IsNot Nothing Then
            sysDiv = _tubingSystem.SystemDivision
        End If
        ' OutdoorUnits must hold at least one unit, since First() throws on an empty sequence; a
        ' non-null SetOutdoorUnit then replaces that master.
        Dim master As FixedOutdoorUnit = _tubingSystem.OutdoorUnits.First().Master
        If _tubingSystem.SetOutdoorUnit IsNot Nothing Then
            master = _tubingSystem.SetOutdoorUnit
        End If

        ' Both flags must be False to bail out; either one being True lets the division branches
        ' run.
        If _tubingSystem.isFlexAir = False AndAlso _tubingSystem.IsMixedFlexAirUSeries() = False Then
            Return minAirFlow
        End If

        ' The Capability division takes a fixed 50 whatever the master is.
        If _tubingSystem.SystemDivisionKey = FixedSystemDivision.Capability_Concentrate.Fixed_ID Then
            minAirFlow = 50
        ElseIf _tubingSystem.SystemDivisionKey = FixedSystemDivision.ConnectIU_Concentrate.Fixed_ID Then
            ' A VRF_AIR master gives 80; every other master gives 50, whether or not its capacity
            ' code is Fixed_25.
            If master.TypeEnum = FixedOutdoorUnit.Types.VRF_AIR Then
                minAirFlow = 80
            ElseIf master.CapacityCode = FixedOutdoorUnit.FixedCapacities.Fixed_25.Code Then
                minAirFlow = 50
            Else
                minAirFlow = 50
            End If
        ElseIf _tubingSystem.SystemDivisionKey = FixedSystemDivision.FlexAir_Concentrate.Fixed_ID Then
            ' The value is set only by the first indoor unit whose condition range is of TempCheck
            ' type, and the loop then stops; with no such unit the result stays -1.
            For Each iu As IndoorUnit In _tubingSystem.IndoorUnits
                Dim condRange As FixedFlexAirConditionRange = FixedDatas.FlexAirConditionRanges.GetItem(iu)
                If condRange IsNot Nothing AndAlso condRange.DataType = FixedFlexAirConditionRange.ConditionDataType.TempCheck Then
                    If master.TypeEnum = FixedOutdoorUnit.Types.VRF_AIR Then
                        minAirFlow = 80
                    ElseIf master.CapacityCode = FixedOutdoorUnit.FixedCapacities.Fixed_25.Code Then
                        minAirFlow = 50
                    Else
                        minAirFlow = 50
                    End If
                    Exit For
                End If
            Next
        ElseIf _tubingSystem.SystemDivisionKey = FixedSystemDivision.LS_Concentrate.Fixed_ID Then
            ' The LS division takes a fixed 50.
            minAirFlow = 50
        End If
        Return minAirFlow
    End Function
    ''' <summary>
    ''' 風量変更　風量MAX
    ''' </summary>
    Public Function GetFlexAirCapacityMax() As Decimal
        Dim sysDiv As FixedSystemDivision = Nothing
        If _tubingSystem.SystemDivision IsNot Nothing Then
            sysDiv = _tubingSystem.SystemDivision
        End If
        Dim master As FixedOutdoorUnit = _tubingSystem.OutdoorUnits.First().Master
        If _tubingSystem.SetOutdoorUnit IsNot Nothing Then
            master = _tubingSystem.SetOutdoorUnit
        End If

        ' Stays -1 unless a branch below finds a limit.
        Dim maxAirFlow As Decimal = -1

        If _tubingSystem.isFlexAir = False AndAlso _tubingSystem.IsMixedFlexAirUSeries() = False Then
            Return maxAirFlow
        End If

        If _tubingSystem.SystemDivisionKey = FixedSystemDivision.Capability_Concentrate.Fixed_ID Then
            ' Default cooling limits for outdoor DB, indoor DB and indoor WB, used when neither
            ' the system division nor the master gives its own.
            Dim roomODBMin As Decimal = FixedDatas.DefaultValues(GlobalModule.DefaultValueKeys.CoolOuDBMin).Value
            Dim roomODBMax As Decimal = FixedDatas.DefaultValues(GlobalModule.DefaultValueKeys.CoolOuDBMax).Value
            Dim roomIDBMin As Decimal = FixedDatas.DefaultValues(GlobalModule.DefaultValueKeys.CoolIuDBMin).Value
            Dim roomIDBMax As Decimal = FixedDatas.DefaultValues(GlobalModule.DefaultValueKeys.CoolIuDBMax).Value
            Dim roomIWBMin As Decimal = FixedDatas.DefaultValues(GlobalModule.DefaultValueKeys.CoolIuWBMin).Value
            Dim roomIWBMax As Decimal = FixedDatas.DefaultValues(GlobalModule.DefaultValueKeys.CoolIuWBMax).Value
            ' A system division value overrides a default only when it is not
            ' UNFIXED_DECIMAL_VALUE.
            If sysDiv IsNot Nothing Then
                roomODBMin =
                If(sysDiv.CoolOuDBMin <> GlobalModule.UNFIXED_DECIMAL_VALUE, sysDiv.CoolOuDBMin, roomODBMin)
                roomODBMax =
                If(sysDiv.CoolOuDBMax <> GlobalModule.UNFIXED_DECIMAL_VALUE, sysDiv.CoolOuDBMax, roomODBMax)
                roomIDBMin =
                If(sysDiv.CoolIuDBMin <> GlobalModule.UNFIXED_DECIMAL_VALUE, sysDiv.CoolIuDBMin, roomIDBMin)
                roomIDBMax =
                If(sysDiv.CoolIuDBMax <> GlobalModule.UNFIXED_DECIMAL_VALUE, sysDiv.CoolIuDBMax, roomIDBMax)
                roomIWBMin =
                If(sysDiv.CoolIuWBMin <> GlobalModule.UNFIXED_DECIMAL_VALUE, sysDiv.CoolIuWBMin, roomIWBMin)
                roomIWBMax =
                If(sysDiv.CoolIuWBMax <> GlobalModule.UNFIXED_DECIMAL_VALUE, sysDiv.CoolIuWBMax, roomIWBMax)
            End If
            ' Master values are applied after system division values, so they win. For example, a
            ' default outdoor DB max of 43, a division value of 46 and an unfixed master value
            ' leave 46.
            If master IsNot Nothing Then
                roomODBMin =
                If(master.CoolOuDBMin <> GlobalModule.UNFIXED_DECIMAL_VALUE, master.CoolOuDBMin, roomODBMin)
                roomODBMax =
                If(master.CoolOuDBMax <> GlobalModule.UNFIXED_DECIMAL_VALUE, master.CoolOuDBMax, roomODBMax)
                roomIDBMin =
                If(master.CoolIuDBMin <> GlobalModule.UNFIXED_DECIMAL_VALUE, master.CoolIuDBMin, roomIDBMin)
                roomIDBMax =
                If(master.CoolIuDBMax <> GlobalModule.UNFIXED_DECIMAL_VALUE, master.CoolIuDBMax, roomIDBMax)
                roomIWBMin =
                If(master.CoolIuWBMin <> GlobalModule.UNFIXED_DECIMAL_VALUE, master.CoolIuWBMin, roomIWBMin)
                roomIWBMax =
                If(master.CoolIuWBMax <> GlobalModule.UNFIXED_DECIMAL_VALUE, master.CoolIuWBMax, roomIWBMax)
            End If

            ' Holds the smallest per-unit limit seen so far, or -1 until the first indoor unit
            ' contributes one.
            Dim cpcMaxAirFlow As Decimal = -1
            Dim cpcAirFlow As Decimal = 0
            Dim maxTempRange As Integer = -1
            ' Every indoor unit with any condition range counts here, not only TempCheck ones as
            ' in the FlexAir division branch.
            For Each iu As IndoorUnit In _tubingSystem.IndoorUnits
                Dim condRange As FixedFlexAirConditionRange = FixedDatas.FlexAirConditionRanges.GetItem(iu)
                If condRange IsNot Nothing Then
                    ' Passing True for isExtension makes the helper keep classifying out-of-limit
                    ' temperatures instead of returning -1 for them.
                    Dim oduDbRange As Integer = GetFlexAirAreaODB_IDB(FlexAirTempAreaCheck.OU_And_IU, iu, roomODBMin, roomODBMax, roomIDBMin, roomIDBMax, True)
                    ' The band index is turned into an airflow value by the unit's condition
                    ' range; the WB side below does the same with its own index.
                    Dim dbAirFlow As Decimal = condRange.GetMaxDiversity(oduDbRange)

                    Dim oduWbRange As Integer = GetFlexAirAreaODB_IWB(FlexAirTempAreaCheck.OU_And_IU, iu, roomODBMin, roomODBMax, roomIWBMin, roomIWBMax, True)
                    Dim wbAirFlow As Decimal = condRange.GetMaxDiversity(oduWbRange)
                    maxTempRange = Math.Max(Math.Max(oduDbRange, oduWbRange), maxTempRange)
                    ' A unit's limit is the smaller of its positive DB and WB values, or the one
                    ' that is positive; a unit with neither positive adds nothing.
                    If dbAirFlow > 0 AndAlso wbAirFlow > 0 Then
                        cpcAirFlow = Math.Min(dbAirFlow, wbAirFlow)
                    ElseIf dbAirFlow > 0 Then
                        cpcAirFlow = dbAirFlow
                    ElseIf wbAirFlow > 0 Then
                        cpcAirFlow = wbAirFlow
                    Else
                        Continue For
                    End If
                    ' Units are combined by minimum. For example, unit A with DB 100 and WB 75
                    ' gives 75, unit B with DB 125 and WB 0 gives 125, and the system limit
                    ' becomes Min(75, 125) = 75.
                    If cpcMaxAirFlow < 0 Then
                        cpcMaxAirFlow = cpcAirFlow
                    Else
                        cpcMaxAirFlow = Math.Min(cpcMaxAirFlow, cpcAirFlow)
                    End If
                End If
            Next
            ' If no unit contributed, maxAirFlow keeps its -1.
            If cpcMaxAirFlow > 0 Then
                maxAirFlow = cpcMaxAirFlow
            End If
        ElseIf _tubingSystem.SystemDivisionKey = FixedSystemDivision.ConnectIU_Concentrate.Fixed_ID Then
            ' VRF_AIR masters and Fixed_25 capacity masters both get 125; any other master gets
            ' 100.
            If master.TypeEnum = FixedOutdoorUnit.Types.VRF_AIR Then
                maxAirFlow = 125
            ElseIf master.CapacityCode = FixedOutdoorUnit.FixedCapacities.Fixed_25.Code Then
                maxAirFlow = 125
            Else
                maxAirFlow = 100
            End If
        ElseIf _tubingSystem.SystemDivisionKey = FixedSystemDivision.FlexAir_Concentrate.Fixed_ID Then
            ' As in the minimum, only the first indoor unit with a TempCheck condition range
            ' decides, and -1 stays if there is none.
            For Each iu As IndoorUnit In _tubingSystem.IndoorUnits
                Dim condRange As FixedFlexAirConditionRange = FixedDatas.FlexAirConditionRanges.GetItem(iu)
                If condRange IsNot Nothing AndAlso condRange.DataType = FixedFlexAirConditionRange.ConditionDataType.TempCheck Then
                    If master.TypeEnum = FixedOutdoorUnit.Types.VRF_AIR Then
                        maxAirFlow = 125
                    ElseIf master.CapacityCode = FixedOutdoorUnit.FixedCapacities.Fixed_25.Code Then
                        maxAirFlow = 125
                    Else
                        maxAirFlow = 100
                    End If
                    Exit For
                End If
            Next
        ElseIf _tubingSystem.SystemDivisionKey = FixedSystemDivision.LS_Concentrate.Fixed_ID Then
            ' The same limit resolution as in the Capability branch: defaults, then system
            ' division, then master.
            Dim roomODBMin As Decimal = FixedDatas.DefaultValues(GlobalModule.DefaultValueKeys.CoolOuDBMin).Value
            Dim roomODBMax As Decimal = FixedDatas.DefaultValues(GlobalModule.DefaultValueKeys.CoolOuDBMax).Value
            Dim roomIDBMin As Decimal = FixedDatas.DefaultValues(GlobalModule.DefaultValueKeys.CoolIuDBMin).Value
            Dim roomIDBMax As Decimal = FixedDatas.DefaultValues(GlobalModule.DefaultValueKeys.CoolIuDBMax).Value
            Dim roomIWBMin As Decimal = FixedDatas.DefaultValues(GlobalModule.DefaultValueKeys.CoolIuWBMin).Value
            Dim roomIWBMax As Decimal = FixedDatas.DefaultValues(GlobalModule.DefaultValueKeys.CoolIuWBMax).Value
            If sysDiv IsNot Nothing Then
                roomODBMin =
                If(sysDiv.CoolOuDBMin <> GlobalModule.UNFIXED_DECIMAL_VALUE, sysDiv.CoolOuDBMin, roomODBMin)
                roomODBMax =
                If(sysDiv.CoolOuDBMax <> GlobalModule.UNFIXED_DECIMAL_VALUE, sysDiv.CoolOuDBMax, roomODBMax)
                roomIDBMin =
                If(sysDiv.CoolIuDBMin <> GlobalModule.UNFIXED_DECIMAL_VALUE, sysDiv.CoolIuDBMin, roomIDBMin)
                roomIDBMax =
                If(sysDiv.CoolIuDBMax <> GlobalModule.UNFIXED_DECIMAL_VALUE, sysDiv.CoolIuDBMax, roomIDBMax)
                roomIWBMin =
                If(sysDiv.CoolIuWBMin <> GlobalModule.UNFIXED_DECIMAL_VALUE, sysDiv.CoolIuWBMin, roomIWBMin)
                roomIWBMax =
                If(sysDiv.CoolIuWBMax <> GlobalModule.UNFIXED_DECIMAL_VALUE, sysDiv.CoolIuWBMax, roomIWBMax)
            End If
            If master IsNot Nothing Then
                roomODBMin =
                If(master.CoolOuDBMin <> GlobalModule.UNFIXED_DECIMAL_VALUE, master.CoolOuDBMin, roomODBMin)
                roomODBMax =
                If(master.CoolOuDBMax <> GlobalModule.UNFIXED_DECIMAL_VALUE, master.CoolOuDBMax, roomODBMax)
                roomIDBMin =
                If(master.CoolIuDBMin <> GlobalModule.UNFIXED_DECIMAL_VALUE, master.CoolIuDBMin, roomIDBMin)
                roomIDBMax =
                If(master.CoolIuDBMax <> GlobalModule.UNFIXED_DECIMAL_VALUE, master.CoolIuDBMax, roomIDBMax)
                roomIWBMin =
                If(master.CoolIuWBMin <> GlobalModule.UNFIXED_DECIMAL_VALUE, master.CoolIuWBMin, roomIWBMin)
                roomIWBMax =
                If(master.CoolIuWBMax <> GlobalModule.UNFIXED_DECIMAL_VALUE, master.CoolIuWBMax, roomIWBMax)
            End If

            ' Smallest per-unit limit across qualifying units, -1 until one is found.
            Dim lsMaxAirFlow As Decimal = -1
            Dim lsAirFlow As Decimal = 0
            For Each iu As IndoorUnit In _tubingSystem.IndoorUnits
                ' Only indoor units whose master has this special action key take part; units with
                ' no master are skipped.
                If iu.Master IsNot Nothing AndAlso iu.Master.SpecialActionKey = GlobalModule.SpecialAction.Fixed_Low_Static_Pressure_Duct_Connect_Type_F Then
                    ' These raw design values are compared directly with the resolved limits here,
                    ' with no _unitSet conversion.
                    Dim oduValue As Decimal = _tubingSystem.OuterDesignCondition.DB.Cooling
                    Dim iduValue As Decimal = iu.Temperature.DB.Cooling
                    Dim iuwbValue As Decimal = iu.Temperature.WB.Cooling

                    Dim dbAirFlow As Decimal = 0
                    ' Any out-of-limit outdoor or indoor DB gives the top value 135. Otherwise the
                    ' indoor DB picks the band: up to 32 gives 135, up to 34 gives 100, up to 36
                    ' gives 75, and above that 50, so an indoor DB of 33.5 gives 100.
                    If oduValue < roomODBMin OrElse roomODBMax < oduValue _
                        OrElse iduValue < roomIDBMin OrElse roomIDBMax < iduValue Then
                        dbAirFlow = 135
                    ElseIf iduValue <= 32 Then
                        dbAirFlow = 135
                    ElseIf iduValue <= 34 Then
                        dbAirFlow = 100
                    ElseIf iduValue <= 36 Then
                        dbAirFlow = 75
                    Else '36<IDB
                        dbAirFlow = 50
                    End If

                    Dim wbAirFlow As Decimal = 0
                    ' The WB bands work the same way with an outdoor DB or indoor WB check: up to
                    ' 24 gives 135, up to 25 gives 100, up to 27 gives 75, and above that 50, so a
                    ' WB of 26 gives 75.
                    If oduValue < roomODBMin OrElse roomODBMax < oduValue _
                        OrElse iuwbValue < roomIWBMin OrElse roomIWBMax < iuwbValue Then
                        wbAirFlow = 135
                    ElseIf iuwbValue <= 24 Then
                        wbAirFlow = 135
                    ElseIf iuwbValue <= 25 Then
                        wbAirFlow = 100
                    ElseIf iuwbValue <= 27 Then
                        wbAirFlow = 75
                    Else '27<IWB
                        wbAirFlow = 50
                    End If

                    ' Every band above assigns a positive value, so the unit's limit is the
                    ' smaller of the two. With the examples above, DB 100 and WB 75 give 75.
                    If dbAirFlow > 0 AndAlso wbAirFlow > 0 Then
                        lsAirFlow = Math.Min(dbAirFlow, wbAirFlow)
                    ElseIf dbAirFlow > 0 Then
                        lsAirFlow = dbAirFlow
                    ElseIf wbAirFlow > 0 Then
                        lsAirFlow = wbAirFlow
                    Else
                        Continue For
                    End If

                    ' Units are combined by minimum, so the most restrictive qualifying indoor
                    ' unit sets the system maximum.
                    If lsMaxAirFlow < 0 Then
                        lsMaxAirFlow = lsAirFlow
                    Else
                        lsMaxAirFlow = Math.Min(lsMaxAirFlow, lsAirFlow)
                    End If
                End If
            Next
            ' When no indoor unit qualifies, maxAirFlow stays -1.
            If lsMaxAirFlow > 0 Then
                maxAirFlow = lsMaxAirFlow
            End If
        End If
        Return maxAirFlow
    End Function
    ''' <summary>
    ''' 台数変更　台数
    ''' </summary>
    Public Function GetFlexAirConnectIUMax() As Integer
        Dim sysDiv As FixedSystemDivision = Nothing
        If _tubingSystem.SystemDivision IsNot Nothing Then
            sysDiv = _tubingSystem.SystemDivision
        End If
        Dim master As FixedOutdoorUnit = _tubingSystem.OutdoorUnits.First().Master
        If _tubingSystem.SetOutdoorUnit IsNot Nothing Then
            master = _tubingSystem.SetOutdoorUnit
        End If

        ' -1 is returned for non-Flex Air systems and unmatched division keys.
        Dim connectIUMax As Integer = -1
        If _tubingSystem.isFlexAir = False AndAlso _tubingSystem.IsMixedFlexAirUSeries() = False Then
            Return connectIUMax
        End If

        If _tubingSystem.SystemDivisionKey = FixedSystemDivision.Capability_Concentrate.Fixed_ID Then
            ' The Capability, ConnectIU and LS divisions all take the master's MaxIndoorunits
            ' directly.
            connectIUMax = master.MaxIndoorunits
        ElseIf _tubingSystem.SystemDivisionKey = FixedSystemDivision.ConnectIU_Concentrate.Fixed_ID Then
            connectIUMax = master.MaxIndoorunits
        ElseIf _tubingSystem.SystemDivisionKey = FixedSystemDivision.FlexAir_Concentrate.Fixed_ID Then
            ' Only the FlexAir division works out the count from temperatures, using the same
            ' default, then division, then master limit resolution.
            Dim roomODBMin As Decimal = FixedDatas.DefaultValues(GlobalModule.DefaultValueKeys.CoolOuDBMin).Value
            Dim roomODBMax As Decimal = FixedDatas.DefaultValues(GlobalModule.DefaultValueKeys.CoolOuDBMax).Value
            Dim roomIDBMin As Decimal = FixedDatas.DefaultValues(GlobalModule.DefaultValueKeys.CoolIuDBMin).Value
            Dim roomIDBMax As Decimal = FixedDatas.DefaultValues(GlobalModule.DefaultValueKeys.CoolIuDBMax).Value
            Dim roomIWBMin As Decimal = FixedDatas.DefaultValues(GlobalModule.DefaultValueKeys.CoolIuWBMin).Value
            Dim roomIWBMax As Decimal = FixedDatas.DefaultValues(GlobalModule.DefaultValueKeys.CoolIuWBMax).Value
            If sysDiv IsNot Nothing Then
                roomODBMin =
                If(sysDiv.CoolOuDBMin <> GlobalModule.UNFIXED_DECIMAL_VALUE, sysDiv.CoolOuDBMin, roomODBMin)
                roomODBMax =
                If(sysDiv.CoolOuDBMax <> GlobalModule.UNFIXED_DECIMAL_VALUE, sysDiv.CoolOuDBMax, roomODBMax)
                roomIDBMin =
                If(sysDiv.CoolIuDBMin <> GlobalModule.UNFIXED_DECIMAL_VALUE, sysDiv.CoolIuDBMin, roomIDBMin)
                roomIDBMax =
                If(sysDiv.CoolIuDBMax <> GlobalModule.UNFIXED_DECIMAL_VALUE, sysDiv.CoolIuDBMax, roomIDBMax)
                roomIWBMin =
                If(sysDiv.CoolIuWBMin <> GlobalModule.UNFIXED_DECIMAL_VALUE, sysDiv.CoolIuWBMin, roomIWBMin)
                roomIWBMax =
                If(sysDiv.CoolIuWBMax <> GlobalModule.UNFIXED_DECIMAL_VALUE, sysDiv.CoolIuWBMax, roomIWBMax)
            End If
            If master IsNot Nothing Then
                roomODBMin =
                If(master.CoolOuDBMin <> GlobalModule.UNFIXED_DECIMAL_VALUE, master.CoolOuDBMin, roomODBMin)
                roomODBMax =
                If(master.CoolOuDBMax <> GlobalModule.UNFIXED_DECIMAL_VALUE, master.CoolOuDBMax, roomODBMax)
                roomIDBMin =
                If(master.CoolIuDBMin <> GlobalModule.UNFIXED_DECIMAL_VALUE, master.CoolIuDBMin, roomIDBMin)
                roomIDBMax =
                If(master.CoolIuDBMax <> GlobalModule.UNFIXED_DECIMAL_VALUE, master.CoolIuDBMax, roomIDBMax)
                roomIWBMin =
                If(master.CoolIuWBMin <> GlobalModule.UNFIXED_DECIMAL_VALUE, master.CoolIuWBMin, roomIWBMin)
                roomIWBMax =
                If(master.CoolIuWBMax <> GlobalModule.UNFIXED_DECIMAL_VALUE, master.CoolIuWBMax, roomIWBMax)
            End If

            ' Decimal lets the Integer counts be compared with Math.Min alongside the Decimal WB
            ' count; -1 means no unit has contributed yet.
            Dim cpcMaxConnectIU As Decimal = -1
            Dim cpcConnectIU As Decimal = 0
            Dim maxTempRange As Integer = -1

            For Each iu As IndoorUnit In _tubingSystem.IndoorUnits
                Dim condRange As FixedFlexAirConditionRange = FixedDatas.FlexAirConditionRanges.GetItem(iu)
                'CPC範囲設定
                If condRange IsNot Nothing AndAlso condRange.DataType = FixedFlexAirConditionRange.ConditionDataType.ConnectIU Then
                    ' The low fan speed flag and the master's MaxIndoorunits are both passed to
                    ' GetMaxConnectIU together with each band index.
                    Dim isFanLow As Boolean = (iu.FanSpeed = GlobalModule.FanSpeeds.Low)
                    Dim oduDbRange As Integer = GetFlexAirAreaODB_IDB(FlexAirTempAreaCheck.OU_And_IU, iu, roomODBMin, roomODBMax, roomIDBMin, roomIDBMax, True)
                    Dim dbMaxConnectIU As Integer = condRange.GetMaxConnectIU(oduDbRange, isFanLow, master.MaxIndoorunits)

                    Dim oduWbRange As Integer = GetFlexAirAreaODB_IWB(FlexAirTempAreaCheck.OU_And_IU, iu, roomODBMin, roomODBMax, roomIWBMin, roomIWBMax, True)
                    Dim wbMaxConnectIU As Decimal = New Decimal(condRange.GetMaxConnectIU(oduWbRange, isFanLow, master.MaxIndoorunits))
                    maxTempRange = Math.Max(Math.Max(oduDbRange, oduWbRange), maxTempRange)
                    ' The combination rule is the same as for airflow: the smaller positive count,
                    ' or the one that is positive, and the unit is skipped if neither is positive.
                    If dbMaxConnectIU > 0 AndAlso wbMaxConnectIU > 0 Then
                        cpcConnectIU = Math.Min(New Decimal(dbMaxConnectIU), wbMaxConnectIU)
                    ElseIf dbMaxConnectIU > 0 Then
                        cpcConnectIU = dbMaxConnectIU
                    ElseIf wbMaxConnectIU > 0 Then
                        cpcConnectIU = wbMaxConnectIU
                    Else
                        Continue For
                    End If

                    If cpcMaxConnectIU < 0 Then
                        cpcMaxConnectIU = cpcConnectIU
                    Else
                        cpcMaxConnectIU = Math.Min(cpcMaxConnectIU, cpcConnectIU)
                    End If
                End If
            Next
            ' Every candidate comes from an Integer, so the conversion back is exact; if no unit
            ' contributed, -1 is kept.
            If cpcMaxConnectIU > 0 Then
                connectIUMax = Convert.ToInt32(cpcMaxConnectIU)
            End If
        ElseIf _tubingSystem.SystemDivisionKey = FixedSystemDivision.LS_Concentrate.Fixed_ID Then
            ' The LS division uses the master's unit limit unchanged.
            connectIUMax = master.MaxIndoorunits
        End If

        Return connectIUMax
    End Function
    ''' <summary>
    ''' Returns a band index for the outdoor DB and indoor DB pair against the condition range's
    ''' Table1 boundaries, or -1 when the unit has no condition range or, without isExtension, when
    ''' a temperature is outside the limits.
    ''' </summary>
    Private Function GetFlexAirAreaODB_IDB(checkType As FlexAirTempAreaCheck, iu As IndoorUnit, coolODBMin As Decimal, coolODBMax As Decimal, coolIDBMin As Decimal, coolIDBMax As Decimal, Optional isExtension As Boolean = False) As Integer
        ' The outdoor design DB and the limits pass through _unitSet.BaseUnitToUnit, so the
        ' out-of-limit test compares values in the same unit.
        Dim odbTemp As Decimal = _unitSet.BaseUnitToUnit(GlobalModule.PhysicalUnitType.Temperature, _tubingSystem.OuterDesignCondition.DB.Cooling) 'OutDoor室外設計温度（冷房）
        Dim coolODBMinTemp As Decimal = _unitSet.BaseUnitToUnit(GlobalModule.PhysicalUnitType.Temperature, coolODBMin)
        Dim coolODBMaxTemp As Decimal = _unitSet.BaseUnitToUnit(GlobalModule.PhysicalUnitType.Temperature, coolODBMax)
        ' With isExtension False an out-of-limit outdoor DB ends the check at -1; all callers in
        ' this class pass True.
        If (odbTemp < coolODBMinTemp OrElse coolODBMaxTemp < odbTemp) AndAlso isExtension = False Then
            Return -1
        End If
        Dim condRange As FixedFlexAirConditionRange = FixedDatas.FlexAirConditionRanges.GetItem(iu)
        If condRange Is Nothing Then Return -1
        Dim idbTemp As Decimal = _tubingSystem.InnerDesignCondition.DB.Cooling 'InDoor室内設計温度（冷房）
        If idbTemp > iu.Temperature.DB.Cooling Then idbTemp = iu.Temperature.DB.Cooling 'UIでの個別入力値で上書き
        ' The value that is checked is the indoor unit's own cooling DB, taken as stored without
        ' BaseUnitToUnit.
        idbTemp = iu.Temperature.DB.Cooling 'UIでの個別入力値で上書き
        Dim coolIDBMinTemp As Decimal = _unitSet.BaseUnitToUnit(GlobalModule.PhysicalUnitType.Temperature, coolIDBMin)
        Dim coolIDBMaxTemp As Decimal = _unitSet.BaseUnitToUnit(GlobalModule.PhysicalUnitType.Temperature, coolIDBMax)
        If (idbTemp < coolIDBMinTemp OrElse coolIDBMaxTemp < idbTemp) AndAlso isExtension = False Then
            Return -1
        End If
        Dim range1_odb As Decimal = _unitSet.BaseUnitToUnit(GlobalModule.PhysicalUnitType.Temperature, condRange.Range1Table1ODB)
        Dim range1_idb As Decimal = _unitSet.BaseUnitToUnit(GlobalModule.PhysicalUnitType.Temperature, condRange.Range1Table1IDB)
        ' Five boundary pairs followed by a 0,0 sentinel that ends the scans below; the boundaries
        ' are used as stored, without conversion.
        Dim OUDB() As Decimal = {condRange.Range1Table1ODB, condRange.Range2Table1ODB,
                       condRange.Range3Table1ODB, condRange.Range4Table1ODB, condRange.Range5Table1ODB, 0}
        Dim lthouseIDB() As Decimal = {condRange.Range1Table1IDB, condRange.Range2Table1IDB,
                       condRange.Range3Table1IDB, condRange.Range4Table1IDB, condRange.Range5Table1IDB, 0}
        Dim maxTempRange As Integer = 0
        ' The IU check looks only at indoor DB: it returns the first band whose boundary is at or
        ' above idbTemp, or the sentinel's index. For example, boundaries 25, 27, 29, 0, 0 with
        ' non-zero outdoor values give band 2 for 28 and band 3 for 30.
        If checkType = FlexAirTempAreaCheck.IU Then
            For i As Integer = 0 To OUDB.Count - 1
                If OUDB(i) = 0 AndAlso lthouseIDB(i) = 0 Then
                    maxTempRange = i
                    Exit For
                End If
                If idbTemp <= lthouseIDB(i) Then
                    Return i
                End If
            Next
            Return maxTempRange
        End If
        ' A point at or below the first band's boundary is band 0 without isExtension; with
        ' isExtension it goes through the interpolation loop instead.
        If odbTemp <= range1_odb OrElse idbTemp <= range1_idb Then
            If isExtension = False Then
                Return 0
            End If
        End If
        For i As Integer = 0 To OUDB.Count - 1
            ' The scan stops at the sentinel, or where a boundary equals coolIDBMax, which would
            ' make the division below divide by zero; that index is returned.
            If (OUDB(i) = 0 AndAlso lthouseIDB(i) = 0) OrElse coolIDBMax - lthouseIDB(i) = 0 Then
                maxTempRange = i
                Exit For
            End If
            ' The outdoor DB limit for band i comes from the line through (boundary IDB, band ODB)
            ' and (coolIDBMax, coolODBMax), read at idbTemp. For example, ODB 40, coolODBMax 46,
            ' coolIDBMax 32, boundary 26 and IDB 29 give (-6 / 6) * 3 + 46 = 43.
            Dim odbTemp2 As Decimal = (((OUDB(i) - coolODBMax) / (coolIDBMax - lthouseIDB(i))) * (idbTemp - lthouseIDB(i))) + coolODBMax
            ' The earlier converted limit is overwritten here; the first band whose interpolated
            ' limit is at or above the outdoor DB is returned.
            coolODBMaxTemp = _unitSet.BaseUnitToUnit(GlobalModule.PhysicalUnitType.Temperature, odbTemp2)
            If odbTemp <= coolODBMaxTemp Then
                Return i
            End If
        Next
        ' Reached when no band fits, giving the index where the scan stopped, or 0 if the loop
        ' finished without stopping.
        Return maxTempRange
    End Function
    ''' <summary>
    ''' The WB counterpart of GetFlexAirAreaODB_IDB: it classifies outdoor DB against indoor WB
    ''' using the condition range's Table2 boundaries, with the same -1 and isExtension rules.
    ''' </summary>
    Private Function GetFlexAirAreaODB_IWB(checkType As FlexAirTempAreaCheck, iu As IndoorUnit, coolODBMin As Decimal, coolODBMax As Decimal, coolIWBMin As Decimal, coolIWBMax As Decimal, Optional isExtension As Boolean = False) As Integer
        Dim odbTemp As Decimal = _unitSet.BaseUnitToUnit(GlobalModule.PhysicalUnitType.Temperature, _tubingSystem.OuterDesignCondition.DB.Cooling) 'OutDoor室外設計温度（冷房）
        Dim coolODBMinTemp As Decimal = _unitSet.BaseUnitToUnit(GlobalModule.PhysicalUnitType.Temperature, coolODBMin)
        Dim coolODBMaxTemp As Decimal = _unitSet.BaseUnitToUnit(GlobalModule.PhysicalUnitType.Temperature, coolODBMax)
        ' An out-of-limit outdoor DB gives -1 only when isExtension is False.
        If (odbTemp < coolODBMinTemp OrElse coolODBMaxTemp < odbTemp) AndAlso isExtension = False Then
            Return -1
        End If
        Dim condRange As FixedFlexAirConditionRange = FixedDatas.FlexAirConditionRanges.GetItem(iu)
        If condRange Is Nothing Then Return -1
        Dim idwbTemp As Decimal = _tubingSystem.InnerDesignCondition.WB.Cooling 'InDoor室内設計温度（冷房）
        If idwbTemp > iu.Temperature.WB.Cooling Then idwbTemp = iu.Temperature.WB.Cooling 'UIでの個別入力値で上書き
        ' The checks use the indoor unit's own cooling WB, taken as stored without BaseUnitToUnit.
        idwbTemp = iu.Temperature.WB.Cooling 'UIでの個別入力値で上書き
        Dim coolIWBMinTemp As Decimal = _unitSet.BaseUnitToUnit(GlobalModule.PhysicalUnitType.Temperature, coolIWBMin)
        Dim coolIWBMaxTemp As Decimal = _unitSet.BaseUnitToUnit(GlobalModule.PhysicalUnitType.Temperature, coolIWBMax)
        If (idwbTemp < coolIWBMinTemp OrElse coolIWBMaxTemp < idwbTemp) AndAlso isExtension = False Then
            Return -1
        End If
        Dim range1_odb As Decimal = _unitSet.BaseUnitToUnit(GlobalModule.PhysicalUnitType.Temperature, condRange.Range1Table2ODB)
        Dim range1_iwb As Decimal = _unitSet.BaseUnitToUnit(GlobalModule.PhysicalUnitType.Temperature, condRange.Range1Table2IWB)
        ' Five Table2 boundary pairs plus a 0,0 sentinel that stops the scans.
        Dim OUWB() As Decimal = {condRange.Range1Table2ODB, condRange.Range2Table2ODB, condRange.Range3Table2ODB,
                       condRange.Range4Table2ODB, condRange.Range5Table2ODB, 0}
        Dim lthouseIWB() As Decimal = {condRange.Range1Table2IWB, condRange.Range2Table2IWB, condRange.Range3Table2IWB,
                       condRange.Range4Table2IWB, condRange.Range5Table2IWB, 0}
        Dim maxTempRange As Integer = 0
        ' The IU check returns the first band whose WB boundary is at or above the indoor WB, or
        ' the sentinel's index if none is.
        If checkType = FlexAirTempAreaCheck.IU Then
            For i As Integer = 0 To OUWB.Count - 1
                If OUWB(i) = 0 AndAlso lthouseIWB(i) = 0 Then
                    maxTempRange = i
                    Exit For
                End If
                If idwbTemp <= lthouseIWB(i) Then
                    Return i
                End If
            Next
            Return maxTempRange
        End If
        ' A point at or below the first Table2 boundary gives band 0 unless isExtension is True.
        If odbTemp <= range1_odb OrElse idwbTemp <= range1_iwb Then
            If isExtension = False Then
                Return 0
            End If
        End If
        For i As Integer = 0 To OUWB.Count - 1
            ' The scan stops at the sentinel, or where a WB boundary equals coolIWBMax so that the
            ' slope would divide by zero.
            If (OUWB(i) = 0 AndAlso lthouseIWB(i) = 0) OrElse coolIWBMax - lthouseIWB(i) = 0 Then
                maxTempRange = i
                Exit For
            End If
            ' Interpolates the outdoor DB limit along the line from (boundary IWB, band ODB) to
            ' (coolIWBMax, coolODBMax). For example, ODB 40, coolODBMax 46, coolIWBMax 24,
            ' boundary 20 and WB 22 give (-6 / 4) * 2 + 46 = 43.
            Dim odbTemp2 As Decimal = (((OUWB(i) - coolODBMax) / (coolIWBMax - lthouseIWB(i))) * (idwbTemp - lthouseIWB(i))) + coolODBMax
            coolODBMaxTemp = _unitSet.BaseUnitToUnit(GlobalModule.PhysicalUnitType.Temperature, odbTemp2)
            If odbTemp <= coolODBMaxTemp Then
                Return i
            End If
        Next
        ' With no matching band, the result is the index where the scan stopped, or 0 if the loop
        ' ran to the end.
        Return maxTempRange
    End Function
#End Region
End Class
