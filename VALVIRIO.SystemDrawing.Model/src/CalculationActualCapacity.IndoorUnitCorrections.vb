' Converts outdoor-unit capacity tables into corrected capacities for each indoor unit, then
' checks them against room loads. CalcIndoorUnitLC fills the shared cool and heat result
' collections with pipe-length and fan factors for every indoor unit. It also rebuilds
' _roomGroups. CalcIndoorUnitsCorrect then reads those results to set each unit's corrected
' cooling, sensible and heating capacity and to total capacity and load for the outdoor unit.
' CheckIndoorUnitsCorrect compares the corrected values with each room group's load and sets
' IsOverCapacity flags, so it depends on both earlier steps having run.
Imports VALVIRIO.SystemDrawing.Properties

Partial Public Class CalculationActualCapacity

#Region "臨時・・・・廃止 - OU Service [CHECK PUMP-DOWN CAPACITY], SyncResultOU() "
#Region "fields"
#End Region

#Region " Indoor Unit Capacity Corrections (Lookup) "

    ''' <summary>
    ''' ★IU容量(能力)補正係数「FxG」参照
    ''' 誘導式参照ＩＵ容量(COOL) = 標準能力データ * (配管長補正係数F * OU容量補正G)
    ''' </summary>
    Private Sub CalcIndoorUnitsCorrect(IsOuCoolingOnly As Boolean)
        ' Running load totals that are written to ResultOU_Cool and ResultOU_Heat at the end; a
        ' room's load is counted once however many units serve it.
        Dim requiredCoolingTotal As Decimal = 0D      '必要負荷(冷房) 合計                             [秒数]
        Dim requiredSensibleTotal As Decimal = 0D        '必要顕熱負荷    
        Dim requiredHeatingTotal As Decimal = 0D      '必要負荷(暖房) 合計 (過去データの暖房利用考慮)  [秒数]


        ' Room keys already counted, kept separately for cooling/sensible and for heating because
        ' heating is skipped for cooling-only units and may be added later by another unit of the
        ' same room.
        Dim roomIds As New List(Of Integer)
        Dim heatRoomIds As New List(Of Integer)

        '能力補正表参照結果を結果テーブルにセットする。
        Dim cool_actual As Decimal = 0   '補正後IU能力の合計
        Dim heat_actual As Decimal = 0   '補正後IU能力の合計
        ' When True, each corrected capacity is the smaller of the catalog-derived value and the
        ' unit's stated capability; when False, the stated capability is used as is.
        Dim correctLimits As Boolean = True        '2023年対応：能力補正上限を採用するかを管理するフラグ。

        '2023年計算式の場合(STからICに変更したための能力上限を適用するかの対応)
        If _calcLogic2023 Then
            correctLimits = _correctIuCapa
        End If


        'EX.室内機容量合計 カタログEX(Cool) = PEL(Cool) * FxG(Cool)
        For Each calcCool As calcIUResult In _resultCool_SOLVIMEX.Values
            ' Stays 0 when the unit has no master record, so with limits on, the unit's corrected
            ' cooling or heating becomes 0.
            Dim exUnitCap_Cool As Decimal = 0D      'EX．室内機容量合計(Cool,A値) 
            Dim exUnitCap_Heat As Decimal = 0D      'EX．室内機容量合計(Heat,A値) 

            If calcCool.iu.Master(False) IsNot Nothing Then
                '台数制御についての変更に区変更
                If Not Me.TubingSystem.IsUseMaximumBuildingDiversity Then
                    ' Without building diversity, only the outdoor unit's final SLC scales the
                    ' catalog value, e.g. 10.0 × 0.9 = 9.0.
                    exUnitCap_Cool = calcCool.iu.Master(False).CoolCapacity * _resultOuCool.FinalSLC
                Else
                    ' With building diversity, the indoor temperature, pipe and fan factors stored
                    ' by CalcIndoorUnitLC are applied as well, e.g. 10.0 × 1 × 0.95 × 0.9 × 0.9 ≈
                    ' 7.70.
                    exUnitCap_Cool = (calcCool.iu.Master(False).CoolCapacity * calcCool.室内温度Factor * calcCool.配管Factor * calcCool.FanFactor) * _resultOuCool.FinalSLC
                End If
            End If

            'IU能力補正(Cool)
            If correctLimits AndAlso exUnitCap_Cool < calcCool.iu.CapabilityCooling Then
                calcCool.iu.CorrectedCooling = exUnitCap_Cool
            Else
                calcCool.iu.CorrectedCooling = calcCool.iu.CapabilityCooling
            End If
            ' The total is taken before the cooling margin below is applied, so CorrectedIUSum
            ' excludes that margin.
            cool_actual += calcCool.iu.CorrectedCooling

            '顕熱
            exUnitCap_Cool = calcCool.iu.CapabilitySensible
            Dim shc As Decimal
            ' Sensible capacity is scaled by the same ratio as cooling, e.g. 7 × 8 / 10 = 5.6; a
            ' zero cooling capability would divide by zero, so the sensible capability is used
            ' unchanged.
            If calcCool.iu.CapabilityCooling <> 0 Then
                shc = calcCool.iu.CapabilitySensible * calcCool.iu.CorrectedCooling / calcCool.iu.CapabilityCooling
            Else
                shc = calcCool.iu.CapabilitySensible
            End If
            ' Takes the smaller of capability and scaled value when limits apply, e.g. min(7, 5.6)
            ' = 5.6.
            If correctLimits AndAlso exUnitCap_Cool < shc Then
                calcCool.iu.CorrectedSensible = exUnitCap_Cool
            Else
                calcCool.iu.CorrectedSensible = shc
            End If



            '顕熱補正に余裕率補正を適用
            calcCool.iu.CorrectedSensible = calcCool.iu.CorrectedSensible * (1 + calcCool.iu.SensibleMargin / 100)

            '冷房能力(余力考慮）
            calcCool.iu.CorrectedCooling *= (1 + (calcCool.iu.CoolingCapasityMargin / 100.0))

            'IU能力補正(冷房⇒全熱交換器のSA考慮追加　2016.06.28)
            CalcIndoorUnitsDuctSensibleHeat(calcCool.iu)


            '室外機のみの処理ではない                       かつ   室内機が冷房専用ではない
            If Not IsOuCoolingOnly AndAlso calcCool.iu.IsCoolingOnly = False Then
                If calcCool.iu.Master(False) IsNot Nothing Then
                    '台数制御についての変更に区変更
                    If Not Me.TubingSystem.IsUseMaximumBuildingDiversity Then
                        exUnitCap_Heat = calcCool.iu.Master(False).HeatCapacity(Me.TubingSystem.UseHeatMax) * _resultOuHeat.FinalSLC
                    Else
                        ' The heating factors live in the separate heat result set under the same
                        ' string key, which CalcIndoorUnitLC adds for every indoor unit.
                        Dim calcHeat As calcIUResult = _resultHeat_SOLVIMEX(calcCool.iu.Key.ToString)
                        exUnitCap_Heat = (calcCool.iu.Master(False).HeatCapacity(Me.TubingSystem.UseHeatMax) * calcHeat.室内温度Factor * calcHeat.配管Factor * calcHeat.FanFactor) * _resultOuHeat.FinalSLC
                    End If
                End If
                'IU能力補正(Heat)
                If correctLimits AndAlso exUnitCap_Heat < calcCool.iu.CapabilityHeating Then
                    calcCool.iu.CorrectedHeating = exUnitCap_Heat
                Else
                    calcCool.iu.CorrectedHeating = calcCool.iu.CapabilityHeating
                End If


                heat_actual += calcCool.iu.CorrectedHeating

            ElseIf IsOuCoolingOnly AndAlso calcCool.iu.IsCoolingOnly Then
                calcCool.iu.CorrectedHeating = 0
            End If
            '必要負荷(冷房) 合計                              [秒数]
            If calcCool.iu.Room Is Nothing Then
                requiredCoolingTotal += calcCool.iu.RequiredCooling
                requiredSensibleTotal += calcCool.iu.RequiredSensible
                If Not IsOuCoolingOnly AndAlso Not calcCool.iu.IsCoolingOnly Then
                    requiredHeatingTotal += calcCool.iu.RequiredHeating
                End If
            Else
                If Not roomIds.Contains(calcCool.iu.Room.Key) Then
                    requiredCoolingTotal += calcCool.iu.Room.LoadCooling
                    requiredSensibleTotal += calcCool.iu.Room.LoadSensible
                    roomIds.Add(calcCool.iu.Room.Key)
                End If
                ' Heating load is added per room by the first unit that qualifies for heating, so
                ' a cooling-only unit listed earlier does not block it.
                If Not IsOuCoolingOnly AndAlso Not calcCool.iu.IsCoolingOnly AndAlso Not heatRoomIds.Contains(calcCool.iu.Room.Key) Then
                    requiredHeatingTotal += calcCool.iu.Room.LoadHeating
                    heatRoomIds.Add(calcCool.iu.Room.Key)
                End If


            End If
        Next


        ' Totals are published only after the loop, so these results are complete only when every
        ' unit in the cool result set has been visited.
        ResultOU_Cool.Required = requiredCoolingTotal       '40パーセント吸収済み後の必要負荷
        ResultOU_Heat.Required = requiredHeatingTotal
        ResultOU_Cool.CorrectedIUSum = cool_actual
        ResultOU_Heat.CorrectedIUSum = heat_actual
    End Sub

    ''' <summary>
    ''' ★同じ系統内のIUの能力合計が、負荷を超えているかをチェック
    ''' </summary>
    Private Function CheckIndoorUnitsCorrect(ByVal isOuCoolingOnly As Boolean) As Boolean
        ' Becomes True if any group falls short only because of control, and stays True for the
        ' rest of the loop.
        Dim result As Boolean = False

        ' Each group is either one room-less unit or all units sharing one room, as built by
        ' CalcIndoorUnitLC.
        For Each rg As RoomGroup In _roomGroups
            Dim iuActualCool As Decimal = 0D
            Dim iuActualSensible As Decimal = 0D
            Dim iuActualHeat As Decimal = 0D
            Dim iuCapCool As Decimal = 0D
            Dim iuCapSensible As Decimal = 0D
            Dim iuCapHeat As Decimal = 0D
            Dim iuActualCoolA As Decimal = 0D
            Dim iuActualSensibleA As Decimal = 0D
            Dim iuActualHeatA As Decimal = 0D

            ' Three sets of sums are kept per group: catalog "A" values from the master, stated
            ' capabilities, and corrected capacities from CalcIndoorUnitsCorrect.
            For Each d As RoomGroup.iuData In rg.iuList.Values
                If d.iu.Master(False) IsNot Nothing Then
                    iuActualCoolA += d.iu.Master(False).CoolCapacity
                    iuActualSensibleA += d.iu.Master(False).SenesibleCapacity
                    If Not isOuCoolingOnly Then
                        iuActualHeatA += d.iu.Master(False).HeatCapacity(Me.TubingSystem.UseHeatMax)
                    End If
                End If
                iuCapCool += d.iu.CapabilityCooling
                iuCapSensible += d.iu.CapabilitySensible
                If Not isOuCoolingOnly Then
                    iuCapHeat += d.iu.CapabilityHeating
                End If
                iuActualCool += d.iu.CorrectedCooling
                iuActualSensible += d.iu.CorrectedSensible
                If Not isOuCoolingOnly Then
                    iuActualHeat += d.iu.CorrectedHeating
                End If

            Next


            ' Clears the group's flags first, so a flag set on an earlier call does not survive
            ' when the group is now sufficient.
            setResultIsOverCapacity(rg, False)
            ' With load sharing, only the catalog sums are compared with the loads, and a
            ' shortfall never sets the control result.
            If Me.TubingSystem.LoadSharing Then
                If iuActualCoolA < rg.RequiredCooling Then
                    setResultIsOverCapacity(rg, True)
                End If
                If iuActualSensibleA < rg.RequiredSensible Then
                    setResultIsOverCapacity(rg, True)
                End If
                '削減諸元が暖房の時は室外機の数用制御フラグをTrueにしない
                If Not isOuCoolingOnly Then
                    If iuActualHeatA < rg.RequiredHeating Then
                        setResultIsOverCapacity(rg, True)
                    End If
                End If
            Else
                ' Example: required 10, corrected 8, catalog 11, capability 9 flags the group;
                ' because the catalog covers the load and the capability is at least the load, the
                ' shortfall is treated as coming from control.
                If iuActualCool < rg.RequiredCooling Then
                    setResultIsOverCapacity(rg, True)
                    If iuActualCoolA >= rg.RequiredCooling Then
                        If iuActualCool < iuCapCool Then
                            If rg.RequiredCooling <= iuCapCool Then
                                '制御のために能力が発揮されていないため、エラーにしない。　対象は確認済みだから。
                                result = True
                            End If
                        End If
                    End If
                End If
                If iuActualSensible < rg.RequiredSensible Then
                    setResultIsOverCapacity(rg, True)
                    If iuActualSensibleA >= rg.RequiredSensible Then
                        If iuActualSensible < iuCapSensible Then
                            If rg.RequiredSensible <= iuCapSensible Then
                                '制御のために能力が発揮されていないため、エラーにしない。　対象は確認済みだから。
                                result = True
                            End If
                        End If
                    End If
                End If
                '削減諸元が暖房の時は室外機の数用制御フラグをTrueにしない
                If Not isOuCoolingOnly Then
                    If iuActualHeat < rg.RequiredHeating Then
                        setResultIsOverCapacity(rg, True)
                        If iuActualHeatA >= rg.RequiredHeating Then
                            If iuActualHeat < iuCapHeat Then
                                If rg.RequiredHeating <= iuCapHeat Then
                                    '制御のために能力が発揮されていないため、エラーにしない。　対象は確認済みだから。
                                    result = True
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        Next

        ' Returns False when at least one shortfall was judged to be caused by control, and True
        ' otherwise, including when groups are short for other reasons.
        If result Then
            Return False '制御による能力不足の可能性が有る
        Else
            Return True
        End If

    End Function

    ''' <summary>
    ''' Writes only to the cooling result set, so the heating results never carry this flag. Every
    ''' unit in the group needs an entry there, which CalcIndoorUnitLC creates.
    ''' </summary>
    Private Sub setResultIsOverCapacity(rg As RoomGroup, value As Boolean)
        For Each d As RoomGroup.iuData In rg.iuList.Values
            _resultCool_SOLVIMEX.Item(d.iu.Key).IsOverCapacity = value
        Next
    End Sub

    ''' <summary>
    ''' ★IU容量(能力)補正係数「FxG」参照
    ''' 誘導式参照ＩＵ容量(COOL) = 標準能力データ * (配管長補正係数F * OU容量補正G)
    ''' </summary>
    ''' <returns>常に配列で返すので、一つ目が規定、二つ目が小容量スイッチの値が入る。</returns>
    Private Function CalcIndoorUnitLC(ou As OutdoorUnit, ByVal isCoolOnly As Boolean) As calcIUResult()
        ' Two slots: index 0 for the cooling result and index 1 for the heating result of the unit
        ' with the lowest pipe factor.
        Dim results(1) As calcIUResult

        'OUマスターの取得
        Dim ouMaster As FixedOutdoorUnit = ou.Master
        ' Without an outdoor master record, both slots come back as Nothing and no results or room
        ' groups are touched.
        If ouMaster Is Nothing Then Return results
        Dim ou_sensibleLCData As FixedDatas.LCDetailData = Nothing
        '室外機の顕熱LC(mW)
        Dim ouSensibleLC As Decimal = 0D

        ' The -1 argument is passed through as is; if no data is found, the rated sensible LC
        ' stays 0, which makes every SHC below 0.
        If Me.TubingSystem.GetLCDetailData(ou_sensibleLCData, ouMaster.Key, -1) Then
            ouSensibleLC = ou_sensibleLCData.SensibleRated
        End If

        '室外機の顕熱LC(補正値)
        Dim OuSensibleLC_Factor As Decimal = 0D ' OU顕熱容量(mW)補正
        Dim sensibleFactorFormula As String = ouMaster.FormulaSensibleLC
        ' A sensible factor formula in the LC detail data overrides the one on the outdoor master.
        If ou_sensibleLCData.SensibleFactor <> String.Empty Then
            sensibleFactorFormula = ou_sensibleLCData.SensibleFactor
        End If
        ' The factor is evaluated at the indoor cooling wet-bulb temperature.
        FixedActualCapacityCalculations.GetFactor(sensibleFactorFormula, Me.TubingSystem.InnerDesignCondition.WB.Cooling, OuSensibleLC_Factor, Me.TubingSystem.InnerDesignCondition.WB.Cooling)


        '----------------------------------------------------------------

        '室内機毎の冷房参照結果を結果コレクションにセットする。
        For Each iu As IndoorUnit In Me.TubingSystem.IndoorUnits

            'IUマスター取得
            Dim iuMaster As FixedIndoorUnit = iu.Master

            ' All factors start at 1 so a unit with no applicable correction is left unscaled.
            Dim HI_配管相当長 As Decimal = 1D            ' 配管長補正係数F　用
            Dim J_OUIU配管相当長補正 As Decimal = 1D     ' 冷房用
            Dim M_OU容量補正G As Decimal = 1D            ' 暖房用
            Dim K_OUIU配管相当長補正 As Decimal = 1D     ' 暖房用

            '室外機と室内機の位置関係による相当長(配管部)
            Dim I_OUIU配管相当長 As Decimal = Me.TubingSystem.Connection.GetTopConnectedTubeLength(iu, ou)
            '相当長さ補正
            Dim D_ActualTubeLength As Decimal = 0

            '③室外機と室内機の位置関係による相当長(落差)
            Dim J_落差相当長 As Decimal

            ' The sign is reversed: a positive elevation becomes a negative drop, and zero or
            ' negative elevation becomes its absolute value.
            If iu.Elevation > 0 Then
                '正の面積
                J_落差相当長 = -iu.Elevation
            Else
                '負の面積
                J_落差相当長 = Math.Abs(iu.Elevation)
            End If
            '落差による補正
            '実長から相当長へ
            If Not FixedActualCapacityCalculations.GetFactor(ouMaster.FormulaDZ, I_OUIU配管相当長, J_OUIU配管相当長補正, J_落差相当長) Then
                ' If the drop correction cannot be evaluated, the height difference adds nothing
                ' to the equivalent length.
                J_OUIU配管相当長補正 = 0
            End If
            '④配管相当長(管+落差(高低差))
            D_ActualTubeLength = I_OUIU配管相当長 + Math.Abs(J_落差相当長 * J_OUIU配管相当長補正)

            ' Lookup: 配管長補正係数 F                                   [係数]
            '       「A.誘導式参照ＩＵ容量」       引数：A.誘導式参照ＩＵ容量     結果:F.配管長補正係数
            If Not FixedActualCapacityCalculations.GetFactor(ouMaster.FormulaD, D_ActualTubeLength, HI_配管相当長, D_ActualTubeLength) Then
                ' A failed lookup means no pipe penalty, and the cap below keeps the factor from
                ' ever raising capacity above 1.
                HI_配管相当長 = 1
            End If
            HI_配管相当長 = Math.Min(HI_配管相当長, 1)

            '暖房相当長
            Dim K_配管相当長 As Decimal = I_OUIU配管相当長

            'OU容量補正G ③Cooling時暖房能力相当長
            If isCoolOnly Then
                '冷房専用なら暖房参照は不要
                K_OUIU配管相当長補正 = 0
                M_OU容量補正G = 1
            Else
                '暖房相当長
                If Not FixedActualCapacityCalculations.GetFactor(ouMaster.FormulaIZ, I_OUIU配管相当長, K_OUIU配管相当長補正, J_落差相当長) Then
                    K_OUIU配管相当長補正 = 0
                End If

                ' The heating equivalent length uses the heating drop correction but the same drop
                ' value as cooling.
                K_配管相当長 = I_OUIU配管相当長 + Math.Abs(J_落差相当長 * K_OUIU配管相当長補正)

                ' Factor G comes from the heating formula at the heating equivalent length;
                ' failure means 1, and the next step caps it at 1.
                If Not FixedActualCapacityCalculations.GetFactor(ouMaster.FormulaI, K_配管相当長, M_OU容量補正G, K_配管相当長) Then
                    M_OU容量補正G = 1
                End If
                '最大1.0
                M_OU容量補正G = Math.Min(M_OU容量補正G, 1)
            End If

            ' Lookup: OU容量補正G                                   [係数]
            '       「C.誘導式参照ＩＵ能力」       引数：C.誘導式参照ＩＵ能力     結果:G.OU容量補正G
            ' 結果テーブルの設定（冷房）
            Dim result_cool As calcIUResult = Nothing
            Dim result_heat As calcIUResult = Nothing
            Dim key As String = iu.Key.ToString
            '冷房か暖房か判断できないため、必ず追加する。
            If Not _resultCool_SOLVIMEX.ContainsKey(key) Then
                ' Entries are added once per key and reused on later calls, so earlier fields such
                ' as margins remain while the factors are overwritten.
                _resultCool_SOLVIMEX.Add(key, New CalculationActualCapacity.calcIUResult)
            End If
            result_cool = _resultCool_SOLVIMEX(key)
            result_cool.iu = iu

            '一番最初のIUの冷房データを暖房でも使えるように代入し、冷系統混在系統でもuccの再計算ができるようにする
            If results(0) Is Nothing Then
                ' The first unit seeds the slot so the comparison below always has a current
                ' choice.
                results(0) = result_cool
            End If

            '室内温度補正係数
            result_cool.室内温度Factor = 1    '対象外なので常に１倍
            result_cool.室内温度FactorOrg = 1

            '配管長補正係数
            result_cool.H_室外_室内_配管相当長 = I_OUIU配管相当長
            result_cool.I_室外上_室内下_落差 = J_落差相当長
            result_cool.I_室外上_室内下_落差補正 = J_OUIU配管相当長補正
            result_cool.J_室外_室内_落差考慮配管長 = D_ActualTubeLength
            result_cool.配管FactorOrg = HI_配管相当長
            result_cool.配管Factor = HI_配管相当長
            ' SHC is the outdoor sensible LC scaled by this unit's pipe factor and the wet-bulb
            ' factor; the next field keeps the value without the pipe factor.
            result_cool.SHC = (ouSensibleLC * HI_配管相当長 * OuSensibleLC_Factor)
            result_cool.SH算出_冷房顕熱負荷 = (ouSensibleLC * OuSensibleLC_Factor)

            If _calcSoftening AndAlso RootConstants.IsLcChecker Then
                ' In softening mode for the LC checker, the lift percentage is applied to the
                ' working pipe factor only, e.g. 0.9 × (100 + 5) / 100 = 0.945, while 配管FactorOrg
                ' keeps 0.9.
                result_cool.配管Factor = (HI_配管相当長 * (100D + Me.TubingSystem.LiftIUCoolSpecialFactor)) / 100D
            End If

            result_cool.室内外ユニットNo = iu.Key
            If iu.Master(False) IsNot Nothing Then
                result_cool.室内外機器名称 = iu.Master(False).ModelName
                result_cool.室内機形名 = iu.Master(False).ModelName
            Else
                result_cool.室内外機器名称 = ""
                result_cool.室内機形名 = ""
            End If

            '室内条件
            result_cool.室内乾球温度 = Me.TubingSystem.InnerDesignCondition.DB.Cooling
            result_cool.室内相対湿度 = Me.TubingSystem.InnerDesignCondition.RH.Cooling

            'IU Fan速度による係数
            result_cool.Fan補正設定 = iu.FanSpeed
            ' The fan factors come from the unit's own fan-speed table at its current speed, one
            ' each for cooling and sensible.
            result_cool.FanFactor = iu.FanSpeedDetail.Cool.Factor(iu.FanSpeed)
            'FANによる全熱の低下分
            result_cool.FanSensibleFactor = iu.FanSpeedDetail.Sensible.Factor(iu.FanSpeed)
            result_cool.AltitudeFactor = _ts.Document.Properties.AltitudeCoefIndoorCool

            '結果テーブルの設定（暖房）
            '冷房か暖房か判断できないため、必ず追加する。
            If Not _resultHeat_SOLVIMEX.ContainsKey(key) Then
                _resultHeat_SOLVIMEX.Add(key, New CalculationActualCapacity.calcIUResult)
            End If
            result_heat = _resultHeat_SOLVIMEX(key)
            result_heat.iu = iu

            '一番最初のIUの冷房データを暖房でも使えるように代入し、冷系統混在系統でもuccの再計算ができるようにする
            If results(1) Is Nothing Then
                results(1) = result_heat
            End If

            '室内温度補正係数
            result_heat.室内温度Factor = 1      '対象外なので常に１倍
            result_heat.室内温度FactorOrg = 1

            '配管長補正係数
            result_heat.H_室外_室内_配管相当長 = I_OUIU配管相当長
            result_heat.I_室外上_室内下_落差 = J_落差相当長
            result_heat.I_室外上_室内下_落差補正 = K_OUIU配管相当長補正
            result_heat.J_室外_室内_落差考慮配管長 = K_配管相当長

            ' For heating, the capacity correction G serves as the pipe factor.
            result_heat.配管Factor = M_OU容量補正G
            result_heat.配管FactorOrg = M_OU容量補正G
            If _calcSoftening AndAlso RootConstants.IsLcChecker Then
                result_heat.配管Factor = (M_OU容量補正G * (100D + Me.TubingSystem.LiftIUHeatSpecialFactor)) / 100D
            End If

            If iu.Master(False) IsNot Nothing Then
                result_heat.室内外機器名称 = iu.Master(False).ModelName
                result_heat.室内機形名 = iu.Master(False).ModelName
            Else
                result_heat.室内外機器名称 = ""
                result_heat.室内機形名 = ""
            End If

            '室内条件
            result_heat.室内乾球温度 = Me.TubingSystem.InnerDesignCondition.DB.Heating
            result_heat.室内相対湿度 = Me.TubingSystem.InnerDesignCondition.RH.Cooling

            'IU Fan速度による係数
            result_heat.Fan補正設定 = iu.FanSpeed
            result_heat.FanFactor = iu.FanSpeedDetail.Heat.Factor(iu.FanSpeed)
            result_heat.AltitudeFactor = _ts.Document.Properties.AltitudeCoefIndoorHeat

            '暖房能力で比較しないと本来の制約がわからない。
            If HI_配管相当長 <> 0.0 AndAlso HI_配管相当長 < results(0).配管Factor Then
                results(0) = result_cool
            End If

            ' Same selection for heating, using G.
            If M_OU容量補正G <> 0.0 AndAlso M_OU容量補正G < results(1).配管Factor Then
                results(1) = result_heat
            End If
        Next

        ' Room groups are rebuilt from scratch on every call, in the order of the indoor unit
        ' list.
        _roomGroups.Clear()
        Dim rg As RoomGroup = Nothing
        Dim rgd As RoomGroup.iuData = Nothing
        For Each iu As IndoorUnit In Me.TubingSystem.IndoorUnits
            ' Each unit without a room gets a group of its own that carries that unit's required
            ' loads.
            If iu.Room Is Nothing Then
                rg = New RoomGroup
                rg.Room = Nothing
                rg.RequiredCooling = iu.RequiredCooling
                rg.RequiredSensible = iu.RequiredSensible
                rg.RequiredHeating = iu.RequiredHeating
                rgd = New RoomGroup.iuData
                rgd.iu = iu
                rg.iuList.Add(iu.Key, rgd)
                _roomGroups.Add(rg)
            Else
                ' A linear search finds an existing group with the same room key; room-less groups
                ' are skipped.
                Dim rg2 As RoomGroup = Nothing
                For Each d As RoomGroup In _roomGroups
                    If d.Room IsNot Nothing AndAlso d.Room.Key = iu.Room.Key Then
                        rg2 = d
                        Exit For
                    End If
                Next
                ' The first unit of a room creates the group and copies the room's loads onto it.
                If rg2 Is Nothing Then
                    rg = New RoomGroup
                    rg.Room = iu.Room
                    rgd = New RoomGroup.iuData
                    rg.RequiredCooling = iu.Room.LoadCooling
                    rg.RequiredSensible = iu.Room.LoadSensible
                    rg.RequiredHeating = iu.Room.LoadHeating
                    rgd.iu = iu
                    rg.iuList.Add(iu.Key, rgd)
                    _roomGroups.Add(rg)
                Else
                    ' Later units of the same room only join the existing group's list.
                    rgd = New RoomGroup.iuData
                    rgd.iu = iu
                    rg2.iuList.Add(iu.Key, rgd)
                End If
            End If
        Next
        ' Per-unit required loads are set after grouping, when each group's size is known.
        For Each d As RoomGroup In _roomGroups
            If d.Room Is Nothing Then
                d.iuList.First.Value.RequiredCooling = d.iuList.First.Value.iu.RequiredCooling
                d.iuList.First.Value.RequiredSensible = d.iuList.First.Value.iu.RequiredSensible
                d.iuList.First.Value.RequiredHeating = d.iuList.First.Value.iu.RequiredHeating
            Else
                If d.iuList.Count = 1 Then
                    d.iuList.First.Value.RequiredCooling = d.iuList.First.Value.iu.Room.LoadCooling
                    d.iuList.First.Value.RequiredSensible = d.iuList.First.Value.iu.Room.LoadSensible
                    d.iuList.First.Value.RequiredHeating = d.iuList.First.Value.iu.Room.LoadHeating
                Else
                    ' Each unit in a shared room gets the full room load, not a share of it; for
                    ' example, two units in a 10 kW room both carry 10.
                    For Each dd As RoomGroup.iuData In d.iuList.Values
                        dd.RequiredCooling = d.Room.LoadCooling
                        dd.RequiredSensible = d.Room.LoadSensible
                        dd.RequiredHeating = d.Room.LoadHeating
                    Next
                End If
            End If
        Next

        ' Slots may still be the first unit's results if no later unit had a smaller non-zero
        ' factor.
        Return results
    End Function

#End Region

#End Region

End Class
