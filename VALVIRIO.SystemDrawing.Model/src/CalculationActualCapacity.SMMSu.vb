' Sizes and evaluates the outdoor unit of an SMMS-u refrigerant system by trying outdoor unit
' candidates until one meets the indoor load and capacity-ratio limits. CalculationSMMSu first
' picks a starting unit and sums the indoor capacity codes and required loads. It then builds a
' candidate list, and for each candidate applies it to the drawing, refreshes tubing and
' connections, and runs the indoor, outdoor and correction calculations before checking the
' result. CalcIndoorUnitRAC fills per-unit cooling and heating records in the shared
' _resultCool_SOLVIMEX and _resultHeat_SOLVIMEX dictionaries with neutral factors, and rebuilds
' _roomGroups to group indoor units by room. The two factor helpers return intake-air correction
' factors for particular indoor unit kinds, falling back to 1 when no formula value is found.
Option Strict On
Imports VALVIRIO.SystemDrawing.Model.GlobalModule
Imports System.Math
Imports VALVIRIO.SystemDrawing.Model.FixedActualCapacityCalculations
Imports MELRERO.Common.Extensions
Imports Belnedex.CadDrawing

Partial Public Class CalculationActualCapacity

    ''' <summary>
    ''' Cleared at the start of each CalculationSMMSu run. While it stays False under auto-sizing,
    ''' candidates come from capacity-based sizing and the loop may stop early for capped fresh-air
    ''' types; when True, the manual selection branch builds the list instead.
    ''' </summary>
    Private _isRequiredOverMaxIuCapacity As Boolean

#Region "室内機計算（SMMS-u）"
    Private Function CalcIndoorUnitRAC(ou As OutdoorUnit,
                                       isCoolOnly As Boolean) As calcIUResult()
        ' Index 0 holds a cooling record and index 1 a heating record; both stay Nothing when the
        ' outdoor unit has no master or there are no indoor units.
        Dim result(1) As calcIUResult
        Dim fou = ou.Master
        If fou Is Nothing Then
            Return result
        End If

        Dim SHC_OU As Decimal = 0
        Dim ld As FixedDatas.LCDetailData = Nothing
        ' Rated sensible capacity of the outdoor unit model; it stays 0 when no LC detail row
        ' exists, which makes every SHC below 0.
        If TubingSystem.GetLCDetailData(ld, fou.Key, -1) Then
            SHC_OU = ld.SensibleRated
        End If

        ' Kept at 1, so SHC equals the rated sensible capacity times the pipe factor.
        Dim ouRatio As Decimal = 1

        For Each iu In TubingSystem.IndoorUnits

            Dim divI As FixedIndoorUnitDivision = iu.MasterDivision

            ' All four correction factors are fixed at 1 here, so the stored pipe and lift
            ' corrections are neutral unless the softening scaling below changes 配管Factor.
            Dim fact1 As Decimal = 1
            Dim fact2 As Decimal = 1
            Dim fact3 As Decimal = 1
            Dim fact4 As Decimal = 1

            '# 最上流の冷媒配管相当長（室外-室内）を計算
            Dim hTubeLength As Decimal = TubingSystem.Connection.GetTopConnectedTubeLength(iu, ou, True, Nothing)

            '# 最上流の冷媒配管相当長（室外-室内）の落差を計算
            Dim hLiftDifference As Decimal = 0
            ' The lift is signed from the outdoor unit's side: an indoor unit at elevation 5 gives
            ' -5, one at elevation -3 gives 3, and a level unit gives 0.
            If 0 < iu.Elevation Then
                hLiftDifference = -1 * iu.Elevation
            Else
                hLiftDifference = Math.Abs(iu.Elevation)
            End If

            '# 最上流の冷媒配管相当長（室外-室内）の落差を計算（落差考慮で使うかもしれない）
            Dim hWeightedTubeLength As Decimal = hTubeLength

            Dim key As String
            Dim r As calcIUResult
            key = iu.Key.ToString

            '# 冷房時 吸込温度計算
            r = Nothing
            ' Records are reused across runs by indoor unit key, so any field not set below keeps
            ' its value from an earlier calculation.
            If Not _resultCool_SOLVIMEX.ContainsKey(key) Then
                _resultCool_SOLVIMEX.Add(key, New calcIUResult())
            End If
            r = _resultCool_SOLVIMEX(key)

            r.iu = iu

            ' The first indoor unit's record seeds the returned cooling slot so the comparison
            ' further down has an entry to compare against.
            If result(0) Is Nothing Then
                result(0) = r
            End If

            r.室内温度Factor = 1
            r.室内温度FactorOrg = 1

            r.H_室外_室内_配管相当長 = hTubeLength
            r.I_室外上_室内下_落差 = hLiftDifference
            r.I_室外上_室内下_落差補正 = fact2

            r.J_室外_室内_落差考慮配管長 = hTubeLength
            r.配管FactorOrg = fact1

            r.配管Factor = fact1

            r.SHC = SHC_OU * fact1 * ouRatio
            r.SH算出_冷房顕熱負荷 = SHC_OU * ouRatio

            ' With softening on and RootConstants.IsLcChecker set, the cooling pipe factor is
            ' scaled by a percentage: a special factor of 10 gives 1 × 110 / 100 = 1.1, while
            ' 配管FactorOrg keeps the unscaled 1.
            If _calcSoftening AndAlso RootConstants.IsLcChecker Then
                r.配管Factor = fact1 * (100 + TubingSystem.LiftIUCoolSpecialFactor) / 100
            End If

            r.室内外ユニットNo = iu.Key

            If iu.Master(False) IsNot Nothing Then
                r.室内外機器名称 = iu.Master(False).ModelName
                r.室内機形名 = iu.Master(False).ModelName
            Else
                r.室内外機器名称 = ""
                r.室内機形名 = ""
            End If

            r.室内乾球温度 = TubingSystem.InnerDesignCondition.DB.Cooling
            r.室内相対湿度 = TubingSystem.InnerDesignCondition.RH.Cooling
            r.Fan補正設定 = iu.FanSpeed
            r.FanFactor = 1
            r.FanSensibleFactor = 1

            ' The altitude coefficient comes from the document properties, separately for cooling
            ' and heating.
            r.AltitudeFactor = _ts.Document.Properties.AltitudeCoefIndoorCool

            '# 暖房時 吐出温度計算
            Dim rh As calcIUResult = Nothing
            If Not _resultHeat_SOLVIMEX.ContainsKey(key) Then
                _resultHeat_SOLVIMEX.Add(key, New calcIUResult())
            End If
            rh = _resultHeat_SOLVIMEX(key)

            rh.iu = iu

            If result(1) Is Nothing Then
                result(1) = rh
            End If

            rh.室内温度Factor = 1
            rh.室内温度FactorOrg = 1

            rh.H_室外_室内_配管相当長 = hTubeLength

            rh.I_室外上_室内下_落差 = hLiftDifference
            rh.I_室外上_室内下_落差補正 = fact4

            rh.J_室外_室内_落差考慮配管長 = hWeightedTubeLength

            rh.配管Factor = fact3
            rh.配管FactorOrg = fact3

            ' Heating counterpart of the cooling softening scaling, using the heating special
            ' factor.
            If _calcSoftening AndAlso RootConstants.IsLcChecker Then
                rh.配管Factor = fact3 * (100 + TubingSystem.LiftIUHeatSpecialFactor) / 100
            End If

            If iu.Master(False) IsNot Nothing Then
                rh.室内外機器名称 = iu.Master(False).ModelName
                rh.室内機形名 = iu.Master(False).ModelName
            Else
                rh.室内外機器名称 = ""
                rh.室内機形名 = ""
            End If

            rh.室内乾球温度 = TubingSystem.InnerDesignCondition.DB.Heating
            rh.室内相対湿度 = TubingSystem.InnerDesignCondition.RH.Cooling
            rh.Fan補正設定 = iu.FanSpeed
            rh.FanFactor = 1
            rh.AltitudeFactor = _ts.Document.Properties.AltitudeCoefIndoorHeat

            ' Swaps in this unit's record when its factor is nonzero and below the kept record's
            ' 配管Factor. With fact1 fixed at 1, this happens only when the kept record's factor was
            ' raised above 1 by the softening scaling.
            If fact1 <> 0 AndAlso fact1 < result(0).配管Factor Then
                result(0) = r
            End If

            If fact3 <> 0 AndAlso fact3 < result(1).配管Factor Then
                result(1) = rh
            End If
        Next

        ' _roomGroups is rebuilt from scratch. Each indoor unit with no room gets its own group,
        ' and units whose rooms share a key share one group that carries that room's loads.
        _roomGroups.Clear()
        Dim roomgrp As RoomGroup = Nothing
        Dim iuD As RoomGroup.iuData = Nothing

        For Each iu As IndoorUnit In TubingSystem.IndoorUnits

            If iu.Room Is Nothing Then

                roomgrp = New RoomGroup
                roomgrp.Room = Nothing
                ' 冷房要求能力
                roomgrp.RequiredCooling = iu.RequiredCooling
                roomgrp.RequiredSensible = iu.RequiredSensible
                roomgrp.RequiredHeating = iu.RequiredHeating

                iuD = New RoomGroup.iuData
                iuD.iu = iu
                roomgrp.iuList.Add(iu.Key, iuD)

                _roomGroups.Add(roomgrp)

            Else

                Dim tempRoomGrp As RoomGroup = Nothing
                ' Linear search over the groups built so far; groups with no room never match.
                For Each rg In _roomGroups
                    If rg.Room IsNot Nothing AndAlso rg.Room.Key = iu.Room.Key Then
                        tempRoomGrp = rg
                        Exit For
                    End If
                Next

                If tempRoomGrp Is Nothing Then
                    roomgrp = New RoomGroup
                    roomgrp.Room = iu.Room

                    iuD = New RoomGroup.iuData
                    ' 冷房要求能力
                    roomgrp.RequiredCooling = iu.Room.LoadCooling
                    roomgrp.RequiredSensible = iu.Room.LoadSensible
                    roomgrp.RequiredHeating = iu.Room.LoadHeating
                    iuD.iu = iu
                    roomgrp.iuList.Add(iu.Key, iuD)

                    _roomGroups.Add(roomgrp)

                Else
                    iuD = New RoomGroup.iuData
                    iuD.iu = iu
                    tempRoomGrp.iuList.Add(iu.Key, iuD)
                End If
            End If
        Next

        ' Assigns each unit's required loads. A unit with no room keeps its own, a unit alone in
        ' its room takes the room's loads, and every unit in a shared room gets the full room
        ' loads rather than a share; for example, two units in a room with a cooling load of 10
        ' each get 10.
        For Each rg In _roomGroups
            If rg.Room Is Nothing Then
                rg.iuList.First.Value.RequiredCooling = rg.iuList.First.Value.iu.RequiredCooling
                rg.iuList.First.Value.RequiredSensible = rg.iuList.First.Value.iu.RequiredSensible
                rg.iuList.First.Value.RequiredHeating = rg.iuList.First.Value.iu.RequiredHeating
            ElseIf rg.iuList.Count = 1 Then
                rg.iuList.First.Value.RequiredCooling = rg.iuList.First.Value.iu.Room.LoadCooling
                rg.iuList.First.Value.RequiredSensible = rg.iuList.First.Value.iu.Room.LoadSensible
                rg.iuList.First.Value.RequiredHeating = rg.iuList.First.Value.iu.Room.LoadHeating
            Else
                For Each dr In rg.iuList.Values
                    dr.RequiredCooling = rg.Room.LoadCooling
                    dr.RequiredSensible = rg.Room.LoadSensible
                    dr.RequiredHeating = rg.Room.LoadHeating
                Next
            End If
        Next

        Return result
    End Function

#End Region

#Region "ＳＭＭＳシステムの能力計算"
    Public Sub CalculationSMMSu()

        ' _isBusy blocks re-entry while a calculation is running, so every exit path below must
        ' clear it.
        If _isBusy Then Exit Sub
        If TubingSystem.SystemDivision Is Nothing Then Exit Sub

        If TubingSystem.GetTypicalFixedOutdoorUnit Is Nothing Then
            Exit Sub
        End If

        _isBusy = True

        _isRequiredOverMaxIuCapacity = False

        ' Only the cool-only types set the flag; the other listed types leave it False, like any
        ' unlisted type.
        Dim isCoolOnly As Boolean = False
        Select Case _ts.UnitType
            Case UnitTypeKeys.CoolOnly, UnitTypeKeys.CoolOnly_with_HighEfficiency
                isCoolOnly = True
            Case UnitTypeKeys.SpaceSaving, UnitTypeKeys.HighHeatingMode, UnitTypeKeys.ColdRegionSpec
        End Select

        '#1 初期の室外機仮決定（室外機に関する仮決定の処理）
        Dim ou As FixedOutdoorUnit = Nothing
        Dim key As Integer = -1
        Dim ouset As List(Of FixedOutdoorUnit) = Nothing

        ' Capacity-rate limit taken from the error check result with item key 1035, or 0 when that
        ' result is absent. It is passed to every candidate search and to the ratio limit.
        Dim maxCapacityRate As Decimal = 0
        Dim chk1 As New SystemCheckList.CheckItem
        If _ts.ErrorCheckClass.Results.GetItemByItemKey(1035, chk1) Then
            maxCapacityRate = chk1.Value
        End If

        ' Chooses the starting outdoor unit: a default all-fresh-air unit, the smallest sizing
        ' candidate, or the system's configured master when auto-sizing is off.
        If _ts.OutdoorunitAutoSize Then
            If _ts.isUtypeAllFresh Then
                ou = FindDefaultOu_AFA()
                If ou Is Nothing Then
                    _isBusy = False
                    Exit Sub
                End If
                ' key is set only on this path; on the others it stays -1 when passed to
                ' CalcIndoorUnitsSMMSu and to the fresh-air lookup below.
                key = ou.Key
            Else
                ouset = _ts.GetNextMinimumCapacityNew(0, maxCapacityRate)
                If (ouset Is Nothing OrElse ouset.Count = 0) Then
                    _isBusy = False
                    Exit Sub
                End If
                ou = ouset.First
            End If

        Else
            ou = _ts.GetSystemOuMaster()

            If ou Is Nothing Then
                _isBusy = False
                Exit Sub
            End If
        End If

        '#3 室内機を計算（Step 2で1度計算しているが念の為）
        CalcIndoorUnitsSMMSu(_ts, ou, key)

        '#2 システムの必要室内機能力を算出
        Dim iuCapacityCode As Decimal = 0
        ' Capacity codes are summed for every unit with a master. Loads are summed once per room:
        ' the first unit seen in a room adds its own RequiredCooling and RequiredHeating, later
        ' units in that room add nothing, and units without a room each add theirs.
        Dim reqCool As Decimal = 0
        Dim reqHeat As Decimal = 0
        Dim rooms As New List(Of Room)
        For Each iu In _ts.IndoorUnits
            If iu.Master(False) IsNot Nothing Then
                iuCapacityCode += iu.Master(False).CapacityCode
            End If
            If iu.Room Is Nothing Then
                reqCool += iu.RequiredCooling
                reqHeat += iu.RequiredHeating
            Else
                If rooms.Contains(iu.Room) = False Then
                    rooms.Add(iu.Room)
                    reqCool += iu.RequiredCooling
                    reqHeat += iu.RequiredHeating
                End If
            End If
        Next

        If _ts.OutdoorunitAutoSize AndAlso _isRequiredOverMaxIuCapacity = False Then

            'RC, HIR OutdoorUnitSet
            If _ts.SystemDivision IsNot Nothing AndAlso _ts.SystemDivision.IsFreshAir Then

                ' A fresh-air system division is evaluated against a single candidate looked up by
                ' key.
                ouset = New List(Of FixedOutdoorUnit) From {FixedDatas.OutdoorUnits(key)}

            Else
                '外気の要素でサイジングを変更する
                Dim sizingMaxCapacity As Double = Convert.ToDouble(iuCapacityCode)
                ' For all-fresh-air U-type, SMMS-infinity all-fresh, or mixed DX interface systems
                ' containing fresh-air units, the summed capacity code used for sizing is capped
                ' at that type's limit. The same conditions end the candidate loop after its first
                ' pass.
                If _ts.isUtypeAllFresh AndAlso iuCapacityCode > 48 Then
                    sizingMaxCapacity = 48
                ElseIf _ts.isUtypeAllFresh_SMMSinfinity AndAlso iuCapacityCode > 52 Then
                    sizingMaxCapacity = 52
                ElseIf _ts.IsMixedDxInterFace Then
                    '混合か否か
                    If _ts.IndoorUnits.Where(Function(x) x.IsAllFreshAir).Any AndAlso iuCapacityCode > 60 Then
                        sizingMaxCapacity = 60
                    End If
                End If
                ouset = _ts.GetNextMinimumCapacityNew(CDec(sizingMaxCapacity), maxCapacityRate)
                If ouset.Count = 0 Then
                    _isBusy = False
                    Exit Sub
                End If
            End If
        Else
            ' Manual selection uses the explicitly set outdoor unit, else the first placed unit's
            ' master, else the smallest sizing candidate.
            ouset = New List(Of FixedOutdoorUnit)
            If _ts.SetOutdoorUnit IsNot Nothing Then
                ouset.Add(_ts.SetOutdoorUnit)
            ElseIf 0 < _ts.OutdoorUnits.Count Then
                ouset.Add(_ts.OutdoorUnits.First.Master)
            Else
                ouset = _ts.GetNextMinimumCapacityNew(0, maxCapacityRate)
                If ouset Is Nothing OrElse ouset.Count = 0 Then
                    _isBusy = False
                    Exit Sub
                End If
            End If
        End If
        ' Both results start as over capacity and are cleared only when a candidate passes. If the
        ' loop runs out, the last candidate tried stays set as the system's typical outdoor unit.
        ResultOU_Cool.IsOverCapacity = True
        ResultOU_Heat.IsOverCapacity = True
        If Not ouset Is Nothing AndAlso 0 < ouset.Count Then
            Dim iMaxCapacityOu As Integer = 0
            Do
                ou = ouset(iMaxCapacityOu)
                ' Applying a candidate changes the tubing. Risers, tubing shapes and connections
                ' are refreshed in this order, and the riser is refreshed again after the
                ' connections change, before the calculations below read tube data.
                _ts.SetTypicalFixedOutdoorUnit(ou)
                _ts.RefreshRiser()
                _ts.CollectPolygonShapes(_ts.SdoPage.Shapes, ReservedLayerKeys.RefrigerantTubing, Nothing, InputModeTypes.None)
                _ts.Connection.RefreshOutdoorUnitConnectionTubes()
                _ts.Connection.RefreshConnections()
                _ts.RefreshRiser()
                _ts.RefreshModelNumbers()

                OverWriteOuTubeInfo()

                ' Each candidate is calculated with key reset to -1, independent of the starting
                ' choice.
                key = -1
                '#3 室内機を計算（Step 2で1度計算しているが念の為）
                CalcIndoorUnitsSMMSu(_ts, ou, key)

                CalcOutdoorUnitSMMSu(_ts, ou)
                iMaxCapacityOu += 1

                CalcIndoorUnitsCorrect(isCoolOnly)

                If CheckIndoorUnitsCorrect(isCoolOnly) AndAlso ou IsNot Nothing AndAlso ou.CapacityCode <> 0 Then
                    ' Example: indoor capacity codes summing 40 on an outdoor code of 32 give 125.
                    ' The candidate passes only if 125 is within both the auto-size ratio and the
                    ' system's maximum ratio.
                    Dim CapacityRatio As Decimal = (iuCapacityCode / ou.CapacityCode) * 100
                    If CapacityRatio <= Math.Min(TubingSystem.AutoSizeCapacityRatio, TubingSystem.GetCapacityRatioMax(Nothing, maxCapacityRate, Nothing)) Then
                        ' Under the 2023 logic, a passing candidate must also deliver corrected
                        ' cooling and heating at least equal to the summed requirements; otherwise
                        ' the ratio check alone is enough.
                        If _calcLogic2023 Then
                            If _resultOuCool.Corrected >= reqCool AndAlso
                            _resultOuHeat.Corrected >= reqHeat Then
                                ResultOU_Cool.IsOverCapacity = False
                                ResultOU_Heat.IsOverCapacity = False
                                _isBusy = False
                                Return
                            End If
                        Else
                            ResultOU_Cool.IsOverCapacity = False
                            ResultOU_Heat.IsOverCapacity = False
                            _isBusy = False
                            Return
                        End If
                    End If
                End If

                ' Without auto-sizing, only the first candidate is evaluated.
                If Not _ts.OutdoorunitAutoSize Then
                    Exit Do
                End If
                If _ts.OutdoorunitAutoSize AndAlso _isRequiredOverMaxIuCapacity = False Then
                    If _ts.isUtypeAllFresh AndAlso iuCapacityCode > 48 Then
                        Exit Do
                    ElseIf _ts.isUtypeAllFresh_SMMSinfinity AndAlso iuCapacityCode > 52 Then
                        Exit Do
                    ElseIf _ts.IsMixedDxInterFace Then
                        If _ts.IndoorUnits.Where(Function(x) x.IsAllFreshAir).Any AndAlso
                        iuCapacityCode > 60 Then
                            Exit Do
                        End If
                    End If
                End If

            Loop While iMaxCapacityOu <> ouset.Count
        End If
        ' Reached when no candidate passed; the over-capacity flags stay True.
        _isBusy = False
    End Sub

    ''' <summary>
    ''' Returns True only for an all-fresh-air U-type indoor unit with a master. FactA then comes
    ''' from the outdoor unit's FormulaL at the unit's cooling dry and wet bulb, and FactF from
    ''' FormulaM at its heating dry bulb; each is set to 1 when GetFactor fails. On False the ByRef
    ''' factors are left untouched.
    ''' </summary>
    Private Function calcSMMS_u_IntakeAirIU(fou As FixedOutdoorUnit, iu As IndoorUnit, ByRef FactA As Decimal, ByRef FactF As Decimal) As Boolean

        Dim res = False
        If Not fou Is Nothing AndAlso Not iu Is Nothing AndAlso
            iu.IsAllFreshAir_Utype(True) AndAlso iu.Master(False) IsNot Nothing Then

            If Not GetFactor(fou.FormulaL, iu.Temperature.DB.Cooling, FactA,
                             iu.Temperature.WB.Cooling, Nothing,
                             iu.Master(False).CapacityCode, Nothing) Then
                FactA = 1
            End If

            If Not GetFactor(fou.FormulaM, 0, FactF,
                             iu.Temperature.DB.Heating, Nothing,
                             iu.Master(False).CapacityCode, Nothing) Then
                FactF = 1
            End If

            res = True
        End If

        Return res
    End Function
    ''' <summary>
    ''' DxKit のUシリーズ IU のTF制御
    ''' </summary>
    Private Function calcTF_DxKitUSeriesIU(fou As FixedOutdoorUnit, iu As IndoorUnit, ByRef FactA As Decimal, ByRef FactF As Decimal) As Boolean

        Dim res = False

        ' Applies only under TF or DDC_TF zoning control and only to indoor units whose master has
        ' SpecialActionKey 16. Factors are then derived as for all-fresh-air U-type units, with 1
        ' as the fallback, and a False result leaves them unchanged.
        Select Case TubingSystem.ZoningTemperatureControl
            Case Model.GlobalModule.ZoningTempControls.TF,
                 Model.GlobalModule.ZoningTempControls.DDC_TF

            Case Else
                Return res
        End Select

        If Not fou Is Nothing AndAlso Not iu Is Nothing AndAlso iu.Master(False) IsNot Nothing AndAlso
            iu.Master(False).SpecialActionKey = 16 Then

            If Not GetFactor(fou.FormulaL, iu.Temperature.DB.Cooling, FactA,
                             iu.Temperature.WB.Cooling, Nothing,
                             iu.Master(False).CapacityCode, Nothing) Then
                FactA = 1
            End If

            If Not GetFactor(fou.FormulaM, 0, FactF,
                             iu.Temperature.DB.Heating, Nothing,
                             iu.Master(False).CapacityCode, Nothing) Then
                FactF = 1
            End If

            res = True
        End If

        Return res
    End Function


#End Region

End Class
