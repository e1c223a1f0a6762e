' Works out the actual-capacity correction factors for every indoor unit of one tubing system and
' then chooses indoor models room by room. First it finds the main tube and the longest
' outdoor-unit run, which every unit shares. Then it builds a cooling record and a heating record
' for each unit, holding its temperature, piping, height, fan and altitude factors, in
' _resultCool_SOLVIMEX and _resultHeat_SOLVIMEX. Next it groups the units by room in _roomGroups
' and splits each room's load among them. Finally, with auto-sizing, model selection multiplies
' those stored factors together and calls CalcIU, so the records must be complete before any
' selection starts.
Imports System.Security.Cryptography
Imports System.Windows.Forms.ComponentModel.Com2Interop
Imports Belnedex.CadDrawing
Imports Belnedex.DrawingObjects
Imports MultiLanguageUtility
Imports ST.Common.ACET.Constant
Imports ST.SystemDrawing.Model
Imports VALVIRIO.SystemDrawing.Model.spg2023
Imports VALVIRIO.SystemDrawing.Model.TDLib

Partial Public Class CalculationActualCapacity

#Region " IUの能力計算 (DX ACET) "
    ''' <summary>
    '''     IUの能力計算を行う
    ''' </summary>
    ''' <param name="tubingSystem">配管系統</param>
    ''' <param name="fou">室外機</param>
    ''' <param name="fouID">(OUTPUT)選択された室外機のID</param>
    ''' <returns>計算の成否</returns>
    ''' <remarks></remarks>
    Private Function CalcIndoorUnits(ByVal tubingSystem As TubingSystem, ByVal fou As FixedOutdoorUnit, ByRef fouID As Integer) As Boolean
        ' Rates every indoor unit in the system for cooling and heating, then splits each room's
        ' load among its units and, when auto-sizing is on, picks models. Results go into
        ' _resultCool_SOLVIMEX, _resultHeat_SOLVIMEX and _roomGroups. Every path returns True.
        Dim fixedSystemDivision As FixedSystemDivision = Nothing
        ' Either cool-only unit type marks the whole system as cooling-only. The flag is passed on
        ' to CalcIU and to model selection, and it keeps heating out of the per-room capability
        ' check.
        Dim isOnlyCoolerdSystem As Boolean = False

        If tubingSystem.UnitType = UnitTypeKeys.CoolOnly OrElse tubingSystem.UnitType = UnitTypeKeys.CoolOnly_with_HighEfficiency Then
            isOnlyCoolerdSystem = True
        End If

        ' -1 means no outdoor combination was chosen. Only the fresh-air path with outdoor
        ' auto-sizing, further down, replaces it.
        fouID = -1

        ' 系統区分を取得
        fixedSystemDivision = tubingSystem.SystemDivision

        ' 主配管を取得
        Dim mainTube As Tube = Nothing

        ' The main tube is the first tube, in collection order, that has no inflow item, is fed by
        ' a branch flagged IsOuConnect, or is fed directly by an outdoor unit. If none matches,
        ' mainTube stays Nothing and the outdoor run length below stays 0.
        For Each tubeItem As Tube In tubingSystem.Tubes
            If tubeItem.InItems.Count = 0 Then
                ' 流入分岐，OUが無い場合
                tubeItem.IsMainTube = True
                mainTube = tubeItem
                Exit For
            End If

            ' Only the first inflow item decides the case. A tube fed by an ordinary branch falls
            ' through both tests and the search moves on.
            Dim item = tubeItem.InItems(0)        ' 流入部

            If GetObjectType(item) = ObjectTypeKeys.分岐菅 Then
                Dim branchItem As Branch = CType(item, Branch)
                If branchItem.IsOuConnect = True Then
                    tubeItem.IsMainTube = True
                    mainTube = tubeItem
                    Exit For
                Else

                End If
            ElseIf GetObjectType(item) = ObjectTypeKeys.室外機 Then
                tubeItem.IsMainTube = True
                mainTube = tubeItem
                Exit For
            End If
        Next

        ' This holds the worst-case outdoor leg: the largest connect length over all outdoor units
        ' plus the main tube's equivalent length. Example: connect lengths 5 and 8 with a 20 m
        ' main tube give 28.
        Dim maxMainTubeLength As Decimal = 0        ' 最も離れた室外機までの配管長

        If mainTube Is Nothing = False Then
            For Each ou As OutdoorUnit In tubingSystem.OutdoorUnits
                Dim connectLength As Decimal = 0

                connectLength = tubingSystem.GetOutdoorUnitConnectLength(ou, True)

                ' The main tube length is added to each candidate, so it never changes which
                ' outdoor unit wins; it only shifts the result.
                If maxMainTubeLength < connectLength + mainTube.EquivalentLength Then
                    maxMainTubeLength = connectLength + mainTube.EquivalentLength
                End If
            Next
        End If

        Dim isKitChangeWithWaterRelease As Boolean = False

        ' Per-unit pass. Every factor starts at 1, which means no correction, and keeps 1 whenever
        ' its lookup below fails or is not done.
        For Each iu As IndoorUnit In tubingSystem.IndoorUnits
            Dim masterDivision As FixedIndoorUnitDivision = iu.MasterDivision
            Dim factorW As Decimal = 1
            Dim factorWHeat As Decimal = 1
            Dim factorIU As Decimal = 1
            Dim factorDZ As Decimal = 1
            Dim factorD As Decimal = 1
            Dim factorD2I As Decimal = 1
            Dim factorIUZ As Decimal = 1
            Dim factorIU2 As Decimal = 1
            Dim factorIUOrg As Decimal = 1
            Dim factorDOrg As Decimal = 1

            Dim factorTempIUCool As Decimal = 1
            Dim factorTempIUHeat As Decimal = 1
            Dim factorTempIUH As Decimal = 1
            Dim factorTempOU As Decimal = 1

            ' The flag is False throughout this method, so the kit-series correction is always
            ' tried first. When it returns True, its temperature factors stand and the table
            ' lookups below are skipped. Otherwise fresh-air systems use the regional fresh-air
            ' table, and other systems use the outdoor unit's FormulaA (cooling wet bulb) and
            ' FormulaF (heating dry bulb). Those formulas apply only when DxCorrect_Cool or
            ' DxCorrect_Heat is set.
            If isKitChangeWithWaterRelease = False AndAlso Me.calcTF_DxKitUSeriesIU(fou, iu, factorW, factorWHeat) = False Then

                If tubingSystem.SystemDivision IsNot Nothing AndAlso tubingSystem.SystemDivision.IsFreshAir = True Then
                    ' フレッシュエアでもIU単体補正計算をする
                    If FixedActualCapacityCalculations.GetFactorFreshAir(_ts.Document.Properties.FirstRegion, True, iu.Temperature.WB.Cooling, factorW) = False Then
                        factorW = 1
                    End If
                    If FixedActualCapacityCalculations.GetFactorFreshAir(_ts.Document.Properties.FirstRegion, False, iu.Temperature.DB.Heating, factorWHeat) = False Then
                        factorWHeat = 1
                    End If
                Else
                    If iu.DxCorrect_Cool = True Then
                        If FixedActualCapacityCalculations.GetFactor(fou.FormulaA, iu.Temperature.WB.Cooling, factorW, iu.Temperature.WB.Cooling) = False Then
                            factorW = 1
                        End If
                    Else
                        factorW = 1
                    End If
                    If iu.DxCorrect_Heat = True Then
                        If FixedActualCapacityCalculations.GetFactor(fou.FormulaF, iu.Temperature.DB.Heating, factorWHeat, iu.Temperature.DB.Heating) = False Then
                            factorWHeat = 1
                        End If
                    Else
                        factorWHeat = 1
                    End If
                End If
            End If

            ' IUの計算をする

            Dim T As Decimal = maxMainTubeLength + tubingSystem.Connection.GetTopConnectedTubeLength(iu, mainTube, True)
            ' T is the equivalent pipe run for this unit: the shared outdoor leg plus the tubes
            ' from the main tube up to the unit, plus the farthest flex-air tube when the unit is
            ' a flex-air stand.
            If iu.IsFlexAirStand = True Then
                T = T + iu.GetFlexAirTubeFarthestLength(tubingSystem.Document, True, tubingSystem.EquivalentLengthRatio)
            End If

            Dim dZ As Decimal = 0

            ' dZ is the height difference with its sign flipped. A unit 10 above the outdoor unit
            ' gives -10, a unit 5 below gives 5, and level gives 0.
            If iu.Elevation = 0 Then
                dZ = 0
            ElseIf 0 < iu.Elevation Then
                ' 室内機が上にある場合
                dZ = -1 * iu.Elevation
            Else
                dZ = Math.Abs(iu.Elevation)
            End If

            ' A failed height-factor lookup gives 0, not 1, so the height term vanishes and
            ' FormulaD sees plain T. Otherwise FormulaD gets T plus the absolute weighted height
            ' and, as its last argument, the signed value. Example: T=40, dZ=-10, factorDZ=0.5
            ' gives 45 and 35.
            If FixedActualCapacityCalculations.GetFactor(fou.FormulaDZ, T, factorDZ, dZ) = False Then
                factorDZ = 0
            End If
            If FixedActualCapacityCalculations.GetFactor(fou.FormulaD, T + Math.Abs(factorDZ * dZ), factorD, T + factorDZ * dZ) = False Then
                factorD = 1
            End If

            ' The cooling pipe factor passed on is factorD itself when FormulaD2I is empty.
            ' Otherwise FormulaD2I derives it from factorD and the temperature factor factorW.
            ' Either way it is capped at 1.
            If String.IsNullOrEmpty(fou.FormulaD2I) = True Then
                factorD2I = factorD
            ElseIf FixedActualCapacityCalculations.GetFactor(fou.FormulaD2I, factorD, factorD2I, factorD, factorW) = False Then
                factorD2I = 1
            End If
            If 1 < Convert.ToDouble(factorD2I) Then
                factorD2I = 1
            End If

            ' Heating repeats the length-and-height scheme with FormulaIZ and FormulaI. As for
            ' cooling, a failed height lookup gives 0 and a failed length lookup gives 1.
            If FixedActualCapacityCalculations.GetFactor(fou.FormulaIZ, T, factorIUZ, dZ) = False Then
                factorIUZ = 0
            End If
            If FixedActualCapacityCalculations.GetFactor(fou.FormulaI, T + Math.Abs(factorIUZ * dZ), factorIU2, T + factorIUZ * dZ) = False Then
                factorIU2 = 1
            End If

            ' Under the 2023 logic the piping correction drops out of both modes' effective
            ' factors, because D2I and IU2 become 1. The heating result from FormulaI survives
            ' only in factorIUOrg, for the Org field.
            If Me._calcLogic2023 Then
                factorIUOrg = factorIU2
                factorD2I = 1
                factorIU2 = 1
            End If

            ' These results are not stored here. The same Factor calls are made again when the
            ' records are filled below.
            iu.FanSpeedDetail.Cool.Factor(iu.FanSpeed)
            iu.FanSpeedDetail.Sensible.Factor(iu.FanSpeed)
            iu.FanSpeedDetail.Heat.Factor(iu.FanSpeed)

            ' Altitude coefficients are document-wide, so every unit gets the same pair.
            factorTempIUCool = _ts.Document.Properties.AltitudeCoefIndoorCool
            factorTempIUHeat = _ts.Document.Properties.AltitudeCoefIndoorHeat

            ' The sensible-heat factor comes from the first region and the unit's cooling wet and
            ' dry bulb. It is kept as rCool.SHC and later passed to the model search.
            Dim climZ As Decimal = ConvertValue.ShcFactor(_ts.Document.Properties.FirstRegion, iu.Temperature.WB.Cooling, iu.Temperature.DB.Cooling)

            Dim rCool As CalculationActualCapacity.calcIUResult = Nothing  ' 冷房時
            Dim rHeat As CalculationActualCapacity.calcIUResult = Nothing  ' 暖房時

            ' 結果を記録する
            If Me._resultCool_SOLVIMEX.ContainsKey(iu.Key().ToString) = False Then
                Me._resultCool_SOLVIMEX.Add(iu.Key().ToString, New CalculationActualCapacity.calcIUResult())
            End If
            rCool = Me._resultCool_SOLVIMEX(iu.Key().ToString)
            rCool.iu = iu

            If Me._resultHeat_SOLVIMEX.ContainsKey(iu.Key().ToString) = False Then
                Me._resultHeat_SOLVIMEX.Add(iu.Key().ToString, New CalculationActualCapacity.calcIUResult())
            End If
            rHeat = Me._resultHeat_SOLVIMEX(iu.Key().ToString)
            rHeat.iu = iu


            If tubingSystem.SystemDivision IsNot Nothing AndAlso tubingSystem.SystemDivision.IsFreshAir = True Then
                ' フレッシュエアの場合は，取り込みモードのIndoor Unit の温度を使用する
                rCool.E_室内温度 = iu.Temperature.WB.Cooling
            Else
                rCool.E_室内温度 = iu.Temperature.WB.Cooling
            End If

            ' Three copies of the temperature factor are kept. 室内温度Factor may be softened next,
            ' while NoSoft and Org keep the raw factorW.
            rCool.室内温度Factor = factorW

            rCool.室内温度FactorNoSoft = factorW
            rCool.室内温度FactorOrg = factorW

            ' Softening replaces the factor with CarrierMESoftning_IU's result. LC-checker mode
            ' then scales it by a percentage, so a special factor of 5 multiplies by 1.05. The 1.2
            ' ceiling applies only at Softing2Level 2 or 3.
            If Me._calcSoftening = True Then
                rCool.室内温度Factor = Me.CarrierMESoftning_IU(iu, factorW)

                If RootConstants.IsLcChecker Then
                    rCool.室内温度Factor = rCool.室内温度Factor * (100 + tubingSystem.TempIUCoolSpecialFactor) / 100
                End If

                If 1.2D < rCool.室内温度Factor Then
                    Select Case tubingSystem.OwnerCollection.Document.Softing2Level
                        Case 2, 3
                            rCool.室内温度Factor = 1.2
                    End Select
                End If
            End If

            rCool.H_室外_室内_配管相当長 = T
            rCool.I_室外上_室内下_落差 = dZ
            rCool.I_室外上_室内下_落差補正 = Math.Abs(factorDZ)
            rCool.J_室外_室内_落差考慮配管長 = T + Math.Abs(factorDZ * dZ)

            ' 配管FactorOrg keeps FormulaD's result before the D2I step. 配管Factor0 and NoSoft keep
            ' the D2I value before softening.
            rCool.配管FactorOrg = factorD
            rCool.配管Factor = factorD2I
            rCool.配管FactorNoSoft = factorD2I
            rCool.配管Factor0 = factorD2I

            ' Softening adds the typical outdoor unit's safety margin, SafetyPipe2 at level 2 and
            ' SafetyPipe3 at level 3. Other levels leave the factor alone. Example: 0.9 with
            ' SafetyPipe2 = 5 gives 0.945. No cap of 1 is applied to cooling after this.
            If Me._calcSoftening = True Then

                Select Case tubingSystem.OwnerCollection.Document.Softing2Level
                    Case 2
                        rCool.配管Factor = factorD2I * (100 + tubingSystem.GetTypicalFixedOutdoorUnit().SafetyPipe2) / 100
                    Case 3
                        rCool.配管Factor = factorD2I * (100 + tubingSystem.GetTypicalFixedOutdoorUnit().SafetyPipe3) / 100
                End Select

                If RootConstants.IsLcChecker Then
                    rCool.配管Factor = rCool.配管Factor * (100 + tubingSystem.LiftIUCoolSpecialFactor) / 100
                End If
            End If

            ' With the piping rule unchecked, or in simple mode, the effective and Org cooling
            ' pipe factors become 1. 配管Factor0 and NoSoft still hold the computed value.
            If _ts.Document.IsPipingRuleChecked = False OrElse RootConstants.IsSimpleMode Then
                rCool.配管FactorOrg = 1
                rCool.配管Factor = 1
            End If

            rCool.室内外ユニットNo = iu.Key()
            ' Without a master model, both name fields are set to empty strings rather than left
            ' unset.
            If IsNothing(iu.Master(False)) = False Then
                rCool.室内外機器名称 = iu.Master(False).ModelName()
                rCool.室内機形名 = iu.Master(False).ModelName()
            Else
                rCool.室内外機器名称 = ""
                rCool.室内機形名 = ""
            End If
            rCool.室内乾球温度 = iu.Temperature.DB.Cooling
            rCool.室内相対湿度 = iu.Temperature.RH.Cooling
            rCool.Fan補正設定 = iu.FanSpeed
            ' Fan factors are read for the unit's current fan-speed setting. Cooling keeps
            ' separate total and sensible fan factors, and heating uses only the Heat one.
            rCool.FanFactor = iu.FanSpeedDetail.Cool.Factor(iu.FanSpeed)
            rCool.FanSensibleFactor = iu.FanSpeedDetail.Sensible.Factor(iu.FanSpeed)
            rCool.AltitudeFactor = factorTempIUCool
            rCool.SHC = climZ

            If tubingSystem.SystemDivision IsNot Nothing AndAlso tubingSystem.SystemDivision.IsFreshAir = True Then
                ' フレッシュエアの場合は，取り込みモードのIndoor Unit の温度を使用する
                rHeat.E_室内温度 = iu.Temperature.DB.Heating
            Else
                rHeat.E_室内温度 = iu.Temperature.DB.Heating
            End If

            ' Heating has no CarrierMESoftning step. Only the LC-checker percentage and the 1.2
            ' ceiling at Softing2Level 2 or 3 can change it, and there is no NoSoft copy for the
            ' heating temperature factor.
            rHeat.室内温度Factor = factorWHeat

            rHeat.室内温度FactorOrg = factorWHeat

            If Me._calcSoftening = True Then
                If RootConstants.IsLcChecker Then
                    rHeat.室内温度Factor = rHeat.室内温度Factor * (100 + tubingSystem.TempIUHeatSpecialFactor) / 100
                End If

                If 1.2D < rHeat.室内温度Factor Then
                    Select Case tubingSystem.OwnerCollection.Document.Softing2Level
                        Case 2, 3
                            rHeat.室内温度Factor = 1.2
                    End Select
                End If
            End If

            ' The heating height fields use the FormulaIZ factor instead of the cooling factorDZ.
            rHeat.H_室外_室内_配管相当長 = T
            rHeat.I_室外上_室内下_落差 = dZ
            rHeat.I_室外上_室内下_落差補正 = Math.Abs(factorIUZ)
            rHeat.J_室外_室内_落差考慮配管長 = T + Math.Abs(factorIUZ * dZ)

            ' The heating pipe factor is capped at 1 before any copy is made, and
            ' 配管FactorIsCeiling records that the cap applied. Under the 2023 logic factorIU2 is
            ' already 1, so the flag is not set on that path.
            If 1 < Convert.ToDouble(factorIU2) Then
                ' 1より大きい値にはならない
                rHeat.配管FactorIsCeiling = True
                factorIU2 = 1
            End If

            rHeat.配管Factor = factorIU2
            ' Under the 2023 logic Org shows FormulaI's result before the cap. Otherwise it equals
            ' the capped effective factor.
            rHeat.配管FactorOrg = If(_calcLogic2023, factorIUOrg, factorIU2)
            rHeat.配管Factor0 = factorIU2
            rHeat.配管FactorNoSoft = factorIU2

            ' Heating softening only applies the LC-checker percentage and re-caps at 1; the
            ' SafetyPipe margins are used for cooling only.
            If Me._calcSoftening = True Then
                If RootConstants.IsLcChecker Then
                    rHeat.配管Factor = rHeat.配管Factor * (100 + tubingSystem.LiftIUHeatSpecialFactor) / 100
                End If

                If 1 < Convert.ToDouble(rHeat.配管Factor) Then
                    rHeat.配管Factor = 1
                End If
            End If

            If _ts.Document.IsPipingRuleChecked = False OrElse RootConstants.IsSimpleMode Then
                rHeat.配管FactorOrg = 1
                rHeat.配管Factor = 1
            End If

            If IsNothing(iu.Master(False)) = False Then
                rHeat.室内外機器名称 = iu.Master(False).ModelName()
                rHeat.室内機形名 = iu.Master(False).ModelName()
            Else
                rHeat.室内外機器名称 = ""
                rHeat.室内機形名 = ""
            End If
            rHeat.室内乾球温度 = iu.Temperature.DB.Heating
            rHeat.室内相対湿度 = iu.Temperature.RH.Cooling
            rHeat.Fan補正設定 = iu.FanSpeed
            rHeat.FanFactor = iu.FanSpeedDetail.Heat.Factor(iu.FanSpeed)
            rHeat.AltitudeFactor = factorTempIUHeat

        Next

        ' 室ごとに分類する
        Me._roomGroups.Clear()
        Dim newRoomGroup As CalculationActualCapacity.RoomGroup = Nothing

        Dim iuData As CalculationActualCapacity.RoomGroup.iuData = Nothing

        For Each iu As IndoorUnit In tubingSystem.IndoorUnits
            If iu.Room Is Nothing = True Then
                ' 未所属の場合

                newRoomGroup = New CalculationActualCapacity.RoomGroup
                newRoomGroup.Room = Nothing
                newRoomGroup.RequiredCooling = iu.RequiredCooling
                newRoomGroup.RequiredSensible = iu.RequiredSensible
                newRoomGroup.RequiredHeating = iu.RequiredHeating
                iuData = New CalculationActualCapacity.RoomGroup.iuData
                iuData.iu = iu
                newRoomGroup.iuList.Add(iu.Key, iuData)

                Me._roomGroups.Add(newRoomGroup)
            Else
                ' 室に所属する場合，既に同じ室が存在する場合はそこに追加する
                Dim groupList As CalculationActualCapacity.RoomGroup = Nothing

                For Each g As CalculationActualCapacity.RoomGroup In Me._roomGroups
                    If Not (g.Room Is Nothing) AndAlso g.Room.Key = iu.Room.Key Then
                        groupList = g
                        Exit For
                    End If
                Next

                If groupList Is Nothing Then
                    ' なければ，新規に作成する
                    newRoomGroup = New CalculationActualCapacity.RoomGroup
                    newRoomGroup.Room = iu.Room
                    iuData = New CalculationActualCapacity.RoomGroup.iuData()
                    newRoomGroup.RequiredCooling = iu.Room.LoadCooling
                    newRoomGroup.RequiredSensible = iu.Room.LoadSensible
                    newRoomGroup.RequiredHeating = iu.Room.LoadHeating
                    iuData.iu = iu
                    newRoomGroup.iuList.Add(iu.Key, iuData)

                    Me._roomGroups.Add(newRoomGroup)
                Else
                    iuData = New CalculationActualCapacity.RoomGroup.iuData()
                    iuData.iu = iu
                    groupList.iuList.Add(iu.Key, iuData)
                End If
            End If
        Next

        ' 各室ごとに必要能力を室内機の台数に応じて分割する
        For Each g As CalculationActualCapacity.RoomGroup In Me._roomGroups
            If g.Room Is Nothing = True Then
                ' 未所属の場合
                ' 先頭のIUのデータを使う
                g.iuList.First().Value.RequiredCooling = g.iuList.First().Value.iu.RequiredCooling
                g.iuList.First().Value.RequiredSensible = g.iuList.First().Value.iu.RequiredSensible
                g.iuList.First().Value.RequiredHeating = g.iuList.First().Value.iu.RequiredHeating
            Else
                ' 室に所属する場合
                If g.iuList.Count = 1 Then
                    ' １台のみの場合
                    g.iuList.First().Value.RequiredCooling = g.iuList.First().Value.iu.Room.LoadCooling
                    g.iuList.First().Value.RequiredSensible = g.iuList.First().Value.iu.Room.LoadSensible
                    g.iuList.First().Value.RequiredHeating = g.iuList.First().Value.iu.Room.LoadHeating
                Else
                    Dim coolUnitCount As Integer = 0  ' 冷房能力を持つ室内機の台数
                    Dim sensibleUnitCount As Integer = 0  ' 顕熱能力を持つ室内機の台数
                    Dim heatUnitCount As Integer = 0  ' 暖房能力を持つ室内機の台数
                    ' Heating counts only units that are not cooling-only and have nonzero heat
                    ' capacity under the system's UseHeatMax setting. The same test decides which
                    ' units receive a heating share below.
                    For Each i As CalculationActualCapacity.RoomGroup.iuData In g.iuList.Values
                        If i.iu.Master(False).CoolCapacity() <> 0 Then coolUnitCount += 1
                        If i.iu.Master(False).SenesibleCapacity() <> 0 Then sensibleUnitCount += 1
                        If i.iu.Master(False).HeatCapacity(tubingSystem.UseHeatMax) <> 0 AndAlso i.iu.IsCoolingOnly = False Then heatUnitCount += 1
                    Next
                    For Each i As CalculationActualCapacity.RoomGroup.iuData In g.iuList.Values
                        If i.iu.Master(False).CoolCapacity() <> 0 Then
                            If coolUnitCount <> 0 Then
                                i.RequiredCooling = g.Room.LoadCooling / CDec(coolUnitCount)
                            Else
                                i.RequiredCooling = g.Room.LoadCooling / CDec(g.iuList.Count)
                            End If
                        Else
                            i.RequiredCooling = 0
                        End If
                        ' Unlike cooling, a unit with zero sensible or heat capacity is given no
                        ' value here, so its sensible or heating field keeps what it held before.
                        If i.iu.Master(False).SenesibleCapacity() <> 0 Then
                            If sensibleUnitCount <> 0 Then
                                i.RequiredSensible = g.Room.LoadSensible / CDec(sensibleUnitCount)
                            Else
                                i.RequiredSensible = g.Room.LoadSensible / CDec(g.iuList.Count)
                            End If
                        End If
                        If i.iu.Master(False).HeatCapacity(tubingSystem.UseHeatMax) <> 0 AndAlso i.iu.IsCoolingOnly = False Then
                            If heatUnitCount <> 0 Then
                                i.RequiredHeating = g.Room.LoadHeating / CDec(heatUnitCount)
                            Else
                                i.RequiredHeating = g.Room.LoadHeating / CDec(g.iuList.Count)
                            End If
                        End If
                    Next
                End If
            End If
        Next

        ' Fresh Air & OA Temp Calc.
        If Me._ts.SystemDivision IsNot Nothing AndAlso Me._ts.SystemDivision.IsFreshAir = True AndAlso _ts.OutdoorunitAutoSize = True Then
            fouID = Me.GetCombinedOuKey_AFA()
        End If

        ' 各室ごとに上記で計算された必要能力を満足する機種が存在するか判定する
        For Each g As CalculationActualCapacity.RoomGroup In Me._roomGroups
            Dim requiredCooling As Decimal = 0
            Dim requiredSensible As Decimal = 0
            Dim requiredHeating As Decimal = 0

            If g.Room Is Nothing = True Then
                requiredCooling = g.iuList.First().Value.iu.RequiredCooling
                requiredSensible = g.iuList.First().Value.iu.RequiredSensible
                requiredHeating = g.iuList.First().Value.iu.RequiredHeating
                g.iuList.First().Value.RequiredCooling = requiredCooling
                g.iuList.First().Value.RequiredSensible = requiredSensible
                g.iuList.First().Value.RequiredHeating = requiredHeating
            Else

                requiredCooling = g.Room.LoadCooling
                requiredSensible = g.Room.LoadSensible
                requiredHeating = g.Room.LoadHeating

                If g.iuList.Count = 1 Then
                    g.iuList.First().Value.RequiredCooling = requiredCooling
                    g.iuList.First().Value.RequiredSensible = requiredSensible
                    g.iuList.First().Value.RequiredHeating = requiredHeating

                Else
                    ' Room に対し複数台の場合

                    Dim iuCoolCount As Integer = 0
                    Dim iuSensibleCount As Integer = 0
                    Dim iuHeatCount As Integer = 0

                    ' In a multi-unit room, units that are not auto-sized are calculated first.
                    ' Their capability is taken off the room load, and their own requirement is
                    ' set to that capability. Auto-sized units are only counted here, by capacity
                    ' kind, for the split that follows.
                    For Each it As CalculationActualCapacity.RoomGroup.iuData In g.iuList.Values
                        If Not (_ts.IndoorunitAutoSize = True AndAlso it.iu.ExclideAutoSize = False) Then
                            Me.CalcIU(it.iu.Key(), isOnlyCoolerdSystem)
                            requiredCooling = requiredCooling - it.iu.CapabilityCooling
                            requiredSensible = requiredSensible - it.iu.CapabilitySensible
                            requiredHeating = requiredHeating - it.iu.CapabilityHeating
                            it.RequiredCooling = it.iu.CapabilityCooling
                            it.RequiredSensible = it.iu.CapabilitySensible
                            it.RequiredHeating = it.iu.CapabilityHeating
                        Else
                            If it.iu.Master(False).CoolCapacity() <> 0 Then
                                iuCoolCount += 1
                            End If
                            If it.iu.Master(False).SenesibleCapacity() <> 0 Then
                                iuSensibleCount += 1
                            End If
                            If it.iu.Master(False).HeatCapacity(tubingSystem.UseHeatMax) <> 0 AndAlso it.iu.IsCoolingOnly = False Then
                                iuHeatCount += 1
                            End If

                        End If
                    Next

                    ' Auto-sized units share what is left equally. Example: a 10 kW room with one
                    ' fixed unit rated at 4 kW and two auto units gives 3 kW each. If fixed units
                    ' exceed the room load, the remainder and the shares go negative. Units with
                    ' zero capacity of a kind get 0 for it.
                    For Each iu As CalculationActualCapacity.RoomGroup.iuData In g.iuList.Values
                        If _ts.IndoorunitAutoSize = True AndAlso iu.iu.ExclideAutoSize = False Then
                            ' 自動サイズの場合は後で計算する
                            If iu.iu.Master(False).CoolCapacity() <> 0 Then
                                If iuCoolCount <> 0 Then
                                    iu.RequiredCooling = requiredCooling / CDec(iuCoolCount)
                                Else
                                    iu.RequiredCooling = requiredCooling
                                End If
                            Else
                                iu.RequiredCooling = 0
                            End If
                            If iu.iu.Master(False).SenesibleCapacity() <> 0 Then
                                If iuSensibleCount <> 0 Then
                                    iu.RequiredSensible = requiredSensible / CDec(iuSensibleCount)
                                Else
                                    iu.RequiredSensible = requiredSensible
                                End If
                            Else
                                iu.RequiredSensible = 0
                            End If
                            If iu.iu.Master(False).HeatCapacity(tubingSystem.UseHeatMax) <> 0 AndAlso iu.iu.IsCoolingOnly = False Then
                                If iuHeatCount <> 0 Then
                                    iu.RequiredHeating = requiredHeating / CDec(iuHeatCount)
                                Else
                                    iu.RequiredHeating = CDec(requiredHeating = 0)
                                End If
                            Else
                                iu.RequiredHeating = 0
                            End If

                        Else
                            ' 手動選択の場合， いったん現在の値で計算し，後で再計算する
                        End If
                    Next
                    requiredCooling = 0
                    requiredSensible = 0
                    requiredHeating = 0
                End If
            End If

            ' A group with one unit is sized in a single step; several units go through the
            ' iterative loop below.
            If g.iuList Is Nothing OrElse g.iuList.Count = 1 Then
                ' Room 毎に1台のみの場合，計算する

                ' DXシリーズの選定
                Dim iuKey As Integer = g.iuList.First.Value.iu.Key()
                Dim rCool As CalculationActualCapacity.calcIUResult = Nothing  ' 冷房時
                Dim rHeat As CalculationActualCapacity.calcIUResult = Nothing  ' 暖房時

                ' The unit and the SHC are taken from the cooling record filled in the per-unit
                ' pass, so that pass must already have run for this key.
                rCool = Me._resultCool_SOLVIMEX(iuKey)
                rHeat = Me._resultHeat_SOLVIMEX(iuKey)

                Dim iu As IndoorUnit = rCool.iu
                Dim shc As Decimal = rCool.SHC

                rCool.IsRequiredOverMaxIuCapacity = False
                rHeat.IsRequiredOverMaxIuCapacity = False

                Dim fiuList As List(Of FixedIndoorUnit) = Nothing

                ' The search takes the requirements stored on the IndoorUnit itself and three
                ' combined factors. Cooling multiplies fan, temperature, pipe and altitude.
                ' Sensible uses the sensible fan, pipe and altitude, without temperature. Heating
                ' uses the heating record's fan, temperature, pipe and altitude. The first model
                ' returned is used.
                If tubingSystem.IndoorunitAutoSize = True AndAlso iu.ExclideAutoSize = False Then
                    fiuList = FixedIndoorUnits.GetNextMinimumCapacity(_ts.Document.Properties.SecondRegion(), iu.Master(False).Division().Key, CType(_ts.Document.Properties.Cycle(), CycleKeys), fixedSystemDivision, isOnlyCoolerdSystem Or iu.IsCoolingOnly, iu.RequiredCooling, iu.RequiredSensible, iu.RequiredHeating,
                                                                           rCool.FanFactor * rCool.室内温度Factor * rCool.配管Factor * rCool.AltitudeFactor, rCool.FanSensibleFactor * rCool.配管Factor * rCool.AltitudeFactor, rHeat.FanFactor * rHeat.室内温度Factor * rHeat.配管Factor * rHeat.AltitudeFactor,
                                                                           rCool.SHC, _ts.UseHeatMax, iu.SensibleMargin, iu.CoolingCapasityMargin)

                    If fiuList IsNot Nothing AndAlso 0 < fiuList.Count Then
                        iu.Master(False) = fiuList(0)
                        rCool.IsOverCapacity = False
                        rHeat.IsOverCapacity = False
                    Else

                        ' When no model meets the load, the largest model of the same division is
                        ' installed, and both records are flagged as over capacity and as over the
                        ' maximum IU capacity.
                        iu.Master(False) = FixedIndoorUnits.GetMaxCapacity(_ts.Document.Properties.SecondRegion(), iu.Master(False).Division().Key, CType(_ts.Document.Properties.Cycle(), CycleKeys), fixedSystemDivision, _ts.UseHeatMax)
                        rCool.IsOverCapacity = True
                        rHeat.IsOverCapacity = True
                        rCool.IsRequiredOverMaxIuCapacity = True
                        rHeat.IsRequiredOverMaxIuCapacity = True
                    End If
                Else
                    ' 自動選択でない場合，変更しない．
                    fiuList = New List(Of FixedIndoorUnit) From {iu.Master(False)}
                    iu.Master(False) = fiuList(0)
                    rCool.IsOverCapacity = False
                    rHeat.IsOverCapacity = False
                End If

                ' CalcIU for this key runs after the master model is settled, so the unit's
                ' capability matches the chosen model.
                Me.CalcIU(iuKey, isOnlyCoolerdSystem)
            Else

                ' Iterative sizing for a room with several units. The first round puts every
                ' eligible auto-sized unit on the smallest model and checks the room total. Later
                ' rounds give each unit its share of the remaining load. A round that marks a new
                ' unit as errored triggers another split. Because IsError only goes from False to
                ' True, the number of extra rounds is bounded by the number of units.
                Dim doCalc As Boolean = True
                Dim isError As Boolean = False

                Do While True
                    isError = False
                    If doCalc = True Then
                        For Each iu As CalculationActualCapacity.RoomGroup.iuData In g.iuList.Values
                            Dim rCool As CalculationActualCapacity.calcIUResult = Nothing  ' 冷房時
                            Dim rHeat As CalculationActualCapacity.calcIUResult = Nothing  ' 暖房時

                            rCool = Me._resultCool_SOLVIMEX(iu.iu.Key())
                            rHeat = Me._resultHeat_SOLVIMEX(iu.iu.Key())

                            Dim icu As IndoorUnit = rCool.iu
                            Dim shc As Decimal = rCool.SHC

                            rCool.IsRequiredOverMaxIuCapacity = False
                            rHeat.IsRequiredOverMaxIuCapacity = False

                            Dim fiu As FixedIndoorUnit = Nothing

                            ' Units already marked IsError are left on the model they have, and
                            ' their requirement is treated as fixed.
                            If tubingSystem.IndoorunitAutoSize = True AndAlso icu.ExclideAutoSize = False AndAlso iu.IsError = False Then
                                fiu = FixedIndoorUnits.GetSmallestCapacity(_ts.Document.Properties.SecondRegion(), icu.Master(False).Division().Key, CType(_ts.Document.Properties.Cycle(), CycleKeys), fixedSystemDivision, isOnlyCoolerdSystem Or icu.IsCoolingOnly, _ts.UseHeatMax())
                                If fiu IsNot Nothing Then
                                    icu.Master(False) = fiu
                                    rCool.IsOverCapacity = False
                                    rHeat.IsOverCapacity = False
                                Else

                                    icu.Master(False) = FixedIndoorUnits.GetMaxCapacity(_ts.Document.Properties.SecondRegion(), icu.Master(False).Division().Key, CType(_ts.Document.Properties.Cycle(), CycleKeys), fixedSystemDivision, _ts.UseHeatMax)
                                    rCool.IsOverCapacity = True
                                    rHeat.IsOverCapacity = True
                                    rCool.IsRequiredOverMaxIuCapacity = True
                                    rHeat.IsRequiredOverMaxIuCapacity = True
                                    ' isError is raised only for a unit newly failing this round;
                                    ' it is what keeps the loop going after a later round.
                                    If iu.IsError = False Then
                                        iu.IsError = True
                                        isError = True
                                    End If
                                End If
                            Else
                                rCool.IsOverCapacity = False
                                rHeat.IsOverCapacity = False
                                ' 自動サイズでない場合，エラー判定はしない
                            End If

                            Me.CalcIU(iu.iu.Key(), isOnlyCoolerdSystem)
                        Next
                    Else

                        For Each iu As CalculationActualCapacity.RoomGroup.iuData In g.iuList.Values
                            Dim rCool As CalculationActualCapacity.calcIUResult = Nothing  ' 冷房時
                            Dim rHeat As CalculationActualCapacity.calcIUResult = Nothing  ' 暖房時

                            rCool = Me._resultCool_SOLVIMEX(iu.iu.Key())
                            rHeat = Me._resultHeat_SOLVIMEX(iu.iu.Key())

                            Dim iud As IndoorUnit = rCool.iu
                            Dim shc As Decimal = rCool.SHC

                            rCool.IsRequiredOverMaxIuCapacity = False
                            rHeat.IsRequiredOverMaxIuCapacity = False

                            Dim fiuList As List(Of FixedIndoorUnit) = Nothing

                            ' A later round uses each unit's share, held in its iuData rather than
                            ' on the IndoorUnit, with the same factor products as the single-unit
                            ' case.
                            If tubingSystem.IndoorunitAutoSize = True AndAlso iud.ExclideAutoSize = False AndAlso iu.IsError = False Then
                                fiuList = FixedIndoorUnits.GetNextMinimumCapacity(_ts.Document.Properties.SecondRegion(), iud.Master(False).Division().Key, CType(_ts.Document.Properties.Cycle(), CycleKeys), fixedSystemDivision, isOnlyCoolerdSystem Or iud.IsCoolingOnly, iu.RequiredCooling, iu.RequiredSensible, iu.RequiredHeating,
                            rCool.FanFactor * rCool.室内温度Factor * rCool.配管Factor * rCool.AltitudeFactor,
                            rCool.FanSensibleFactor * rCool.配管Factor * rCool.AltitudeFactor,
                            rHeat.FanFactor * rHeat.室内温度Factor * rHeat.配管Factor * rHeat.AltitudeFactor,
                            rCool.SHC, _ts.UseHeatMax, iud.SensibleMargin, iud.CoolingCapasityMargin)
                                If fiuList IsNot Nothing AndAlso 0 < fiuList.Count Then
                                    iud.Master(False) = fiuList(0)

                                    rCool.IsOverCapacity = False
                                    rHeat.IsOverCapacity = False
                                Else
                                    iud.Master(False) = FixedIndoorUnits.GetMaxCapacity(_ts.Document.Properties.SecondRegion(), iud.Master(False).Division().Key, CType(_ts.Document.Properties.Cycle(), CycleKeys), fixedSystemDivision, _ts.UseHeatMax)
                                    rCool.IsOverCapacity = True
                                    rHeat.IsOverCapacity = True
                                    rCool.IsRequiredOverMaxIuCapacity = True
                                    rHeat.IsRequiredOverMaxIuCapacity = True
                                    If iu.IsError = False Then
                                        iu.IsError = True
                                        isError = True
                                    End If
                                End If
                            Else
                                ' 自動サイズでない場合，
                                Dim fiuSelectedList As List(Of FixedIndoorUnit) = New List(Of FixedIndoorUnit) From {iud.Master(False)}
                                iud.Master(False) = fiuSelectedList(0)
                                rCool.IsOverCapacity = False
                                rHeat.IsOverCapacity = False
                            End If

                            Me.CalcIU(iu.iu.Key(), isOnlyCoolerdSystem)

                        Next

                    End If
                    ' After a later round, having no new failure ends the loop. Otherwise the load
                    ' is split again and another round runs.
                    If doCalc = False AndAlso isError = False Then
                        Exit Do
                    End If
                    ' Only the first round checks the room total. It sums each unit's capability,
                    ' limited to its catalog capacity. Heating is summed only when the system is
                    ' not cooling-only and the unit is not cooling-only.
                    If doCalc = True Then

                        ' 実績を計算する
                        Dim coolRes As Decimal = 0
                        Dim sensRes As Decimal = 0
                        Dim heatRes As Decimal = 0

                        For Each iu As CalculationActualCapacity.RoomGroup.iuData In g.iuList.Values
                            Me.CalcIU(iu.iu.Key(), isOnlyCoolerdSystem)
                            coolRes = coolRes + Math.Min(iu.iu.CapabilityCooling, iu.iu.Master(False).CoolCapacity)
                            sensRes = sensRes + Math.Min(iu.iu.CapabilitySensible, iu.iu.Master(False).SenesibleCapacity)
                            If isOnlyCoolerdSystem = False AndAlso iu.iu.IsCoolingOnly = False Then
                                heatRes = heatRes + Math.Min(iu.iu.CapabilityHeating, iu.iu.Master(False).HeatCapacity(_ts.UseHeatMax))
                            End If
                        Next


                        ' The empty branches mean the load is not met and the loop goes on to
                        ' split it. Otherwise the smallest models already suffice and the loop
                        ' ends. g.Room is never Nothing here, since only room groups hold several
                        ' units.
                        If isOnlyCoolerdSystem = True AndAlso (g.Room.LoadCooling > coolRes OrElse g.Room.LoadSensible > sensRes) Then
                        ElseIf isOnlyCoolerdSystem = False AndAlso (g.Room.LoadCooling > coolRes OrElse g.Room.LoadSensible > sensRes OrElse g.Room.LoadHeating > heatRes) Then
                        Else
                            Exit Do
                        End If
                    End If

                    ' From here on every round sizes units to shares, and the shares are rebuilt
                    ' from the full room loads.
                    doCalc = False
                    requiredCooling = g.Room.LoadCooling
                    requiredSensible = g.Room.LoadSensible
                    requiredHeating = g.Room.LoadHeating

                    Dim iuCoolCount As Integer = g.iuList.Count()
                    Dim iuSensibleCount As Integer = g.iuList.Count()
                    Dim iuHeatCount As Integer = g.iuList.Count()

                    ' Room ごとの必要能力から個々の必要能力を算出する
                    For Each iu As CalculationActualCapacity.RoomGroup.iuData In g.iuList.Values
                        ' Fixed and errored units are recalculated, and their capability is
                        ' subtracted from the room load. Errored units also take their capability
                        ' as their requirement. Each such unit drops out of all three share
                        ' counts.
                        If (_ts.IndoorunitAutoSize = False OrElse iu.iu.ExclideAutoSize = True) OrElse iu.IsError = True Then
                            Me.CalcIU(iu.iu.Key(), isOnlyCoolerdSystem)
                            ' 自動サイズでないか，すでに制限能力以上のIUがある場合
                            requiredCooling = requiredCooling - iu.iu.CapabilityCooling
                            requiredSensible = requiredSensible - iu.iu.CapabilitySensible
                            requiredHeating = requiredHeating - iu.iu.CapabilityHeating
                            If iu.IsError = True Then
                                iu.RequiredCooling = iu.iu.CapabilityCooling
                                iu.RequiredSensible = iu.iu.CapabilitySensible
                                iu.RequiredHeating = iu.iu.CapabilityHeating
                            End If
                            iuCoolCount -= 1
                            iuSensibleCount -= 1
                            iuHeatCount -= 1

                        Else
                            ' An auto unit whose model has no capacity of a kind gets 0 for it and
                            ' leaves that count.
                            If iu.iu.Master(False).CoolCapacity() = 0 Then
                                iu.RequiredCooling = 0
                                iuCoolCount -= 1
                            End If
                            If iu.iu.Master(False).SenesibleCapacity() = 0 Then
                                iu.RequiredSensible = 0
                                iuSensibleCount -= 1
                            End If
                            If iu.iu.Master(False).HeatCapacity(_ts.UseHeatMax) = 0 OrElse iu.iu.IsCoolingOnly = True Then
                                iu.RequiredHeating = 0
                                iuHeatCount -= 1
                            End If
                        End If
                    Next
                    ' With no unit left to share any load, nothing can change in another round, so
                    ' the loop stops.
                    If iuCoolCount = 0 AndAlso iuSensibleCount = 0 AndAlso iuHeatCount = 0 Then
                        Exit Do
                    End If

                    ' Shares go only to kinds still nonzero on the unit. Example: a 12 kW room
                    ' with one errored unit at 5 kW and two auto units gives 3.5 kW each.
                    For Each iu As CalculationActualCapacity.RoomGroup.iuData In g.iuList.Values
                        If _ts.IndoorunitAutoSize = True AndAlso iu.iu.ExclideAutoSize = False AndAlso iu.IsError = False Then
                            ' 自動サイズの場合は後で計算する

                            If iu.RequiredCooling <> 0 Then
                                If iuCoolCount <> 0 Then
                                    iu.RequiredCooling = requiredCooling / CDec(iuCoolCount)
                                Else
                                    iu.RequiredCooling = requiredCooling
                                End If
                            End If
                            If iu.RequiredSensible <> 0 Then
                                If iuSensibleCount <> 0 Then
                                    iu.RequiredSensible = requiredSensible / CDec(iuSensibleCount)
                                Else
                                    iu.RequiredSensible = requiredSensible
                                End If
                            End If
                            If iu.RequiredHeating <> 0 Then
                                If iuHeatCount <> 0 Then
                                    iu.RequiredHeating = requiredHeating / CDec(iuHeatCount)
                                Else
                                    iu.RequiredHeating = requiredHeating
                                End If
                            End If
                        End If
                    Next
                Loop

            End If
        Next

        ' Over-capacity results are reported through the record flags and the per-unit IsError
        ' values, not through the return value.
        Return True
    End Function

#End Region
End Class
