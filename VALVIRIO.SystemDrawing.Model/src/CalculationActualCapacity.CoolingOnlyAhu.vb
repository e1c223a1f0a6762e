' Works out the actual cooling and heating capacity of a system that has one air-handling indoor
' unit fed by one outdoor unit, and can pick the outdoor and indoor models by auto-sizing. The
' routine walks the outdoor candidates in order. For each one it rebuilds the tubing connections,
' then derives the pipe-length, elevation, temperature and outdoor-air correction factors. These
' go into the per-unit cooling and heating result objects and into the shared outdoor result
' objects. The corrected outdoor capacity then caps each indoor candidate's capacity, and the
' search stops at the first outdoor and indoor pair that covers the required load scaled by the
' operational load ratio.
Option Explicit On
Option Strict Off

Imports VALVIRIO.ExBook.Model
Imports VALVIRIO.SystemDrawing.Common

Partial Public Class CalculationActualCapacity
    ''' <summary>
    ''' The tubing system being calculated; every step below reads and rewrites its outdoor units,
    ''' connections and documents through this field.
    ''' </summary>
    Private _ts As TubingSystem


#Region "結果格納領域"

    ''' <summary>
    ''' Cooling results for each indoor unit, keyed by the unit key as a string; an entry is created
    ''' only when missing, so later runs overwrite the same calcIUResult object in place.
    ''' </summary>
    Private _resultCool_SOLVIMEX As Dictionary(Of String, calcIUResult)
    ''' <summary>
    ''' Heating counterpart of the cooling dictionary, with the same keys and the same reuse of
    ''' existing entries.
    ''' </summary>
    Private _resultHeat_SOLVIMEX As Dictionary(Of String, calcIUResult)
#End Region

    ''' <summary>
    ''' Cleared on every exit below except the one taken when no main tube exists.
    ''' </summary>
    Private _isBusy As Boolean
    ''' <summary>
    ''' When True, the softening adjustments (safety margins by Softing2Level, special LC factors
    ''' and the 1.2 caps) are applied on top of the raw factors; the raw values stay in the Org and
    ''' NoSoft fields.
    ''' </summary>
    Private _calcSoftening As Boolean

#Region "coolingのみのI/U配置時算定"

    ''' <summary>
    ''' アハみユニットの1：1計算 
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub CalcAHU_1on1()


        Dim ou As OutdoorUnit
        Dim iuResultCool As calcIUResult = Nothing
        Dim iuResultHeat As calcIUResult = Nothing

        ' Operational load is a percentage, so 80 becomes 0.8, and a required load of 10 then
        ' needs a corrected capacity of at least 8.
        Dim opRatio As Decimal = CDec(_ts.OperationalLoad / 100)

        Dim ousys As List(Of FixedOutdoorUnit) = Nothing

        ' With outdoor auto-size the candidate list comes from the main tube; with a fixed model
        ' it holds only the system's master outdoor unit, so the loop below runs once.
        If _ts.OutdoorunitAutoSize Then
            'オートサイズの場合はメインチューブに接続されているOUリストを取得する
            ousys = _ts.GetNextMinimumCapacityNew(0, 0)

            ' No candidate means nothing can be sized, so the routine leaves without writing any
            ' results.
            If ousys.Count = 0 Then
                _isBusy = False
                Exit Sub
            End If
        Else
            ousys = New List(Of FixedOutdoorUnit)
            Dim ousm As FixedOutdoorUnit = _ts.GetSystemOuMaster()
            If ousm Is Nothing Then
                _isBusy = False
                Exit Sub
            End If
            ousys.Add(ousm)
        End If


        ''OUリストがあるとき
        If ousys IsNot Nothing AndAlso ousys.Count > 0 Then
            ' Index of the next outdoor candidate; it is raised before the checks so Continue Do
            ' moves on to the next model.
            Dim i As Integer = 0
            'アハ○自動サイズの初期化
            Dim isAutoSizeOuOk As Boolean = False
            ' Both flags live outside the loop, so once one of them turns True it stays True for
            ' the later outdoor candidates.
            Dim isAutoSizeIuOk As Boolean = False

            ' Each pass tries one outdoor model; the loop ends after the last candidate or as soon
            ' as both the outdoor and indoor checks pass.
            Do
                'OUの各型名について処理を振り分ける
                Dim fouSys As FixedOutdoorUnit = ousys(i)
                'OU型式で固定されているOU情報を取得
                _ts.SetTypicalFixedOutdoorUnit(fouSys)
                ' The riser, polygon shapes and connections are rebuilt after the typical unit
                ' changes, because the tube lengths read below depend on the model just set.
                _ts.RefreshRiser()

                _ts.CollectPolygonShapes(_ts.SdoPage.Shapes, GlobalModule.ReservedLayerKeys.RefrigerantTubing, Nothing, GlobalModule.InputModeTypes.None)
                _ts.Connection.RefreshOutdoorUnitConnectionTubes()
                ' The riser is refreshed a second time after the connections are rebuilt, and the
                ' model numbers and outdoor tube data are rewritten before any length is measured.
                _ts.Connection.RefreshConnections()

                'Mainチューブの表示更新
                _ts.RefreshRiser()
                'OU型番更新
                _ts.RefreshModelNumbers()
                'OUチューブ情報の上書き処理
                Call OverWriteOuTubeInfo()

                'ouカウンタを増加
                i += 1

                ' The indoor side always uses the first indoor unit of the system.
                ou = _ts.OutdoorUnits.Typical

                ''アハみユニットはすべて１台
                Dim iu As IndoorUnit = _ts.IndoorUnits.First

                'MainTubeが存在しない場合は計算は行わない
                If _ts.MainTube Is Nothing Then
                    ' Without a main tube no length can be measured; this exit leaves _isBusy as
                    ' it was.
                    Exit Sub
                End If

                ' The equivalent length is the main tube plus the longest outdoor unit connection
                ' plus the indoor unit's own tube. For example, 20 + 3 + 5 gives 28.
                Dim T_pipeLength As Decimal = _ts.Connection.GetMainTubeLength(_ts.MainTube, True, Nothing, Nothing)
                ' Only the longest outdoor unit connection counts, so connections of 3 and 5 add
                ' 5, not 8.
                Dim T_pipeLengthOuter As Decimal = 0
                For Each topOu As OutdoorUnit In Me.TubingSystem.OutdoorUnits
                    T_pipeLengthOuter = Math.Max(T_pipeLengthOuter, _ts.GetOutdoorUnitConnectLength(topOu, True))
                Next
                T_pipeLength += T_pipeLengthOuter
                T_pipeLength += _ts.Connection.GetTopConnectedTubeLength(iu, _ts.MainTube, True, Nothing)

                Dim masterDevision As FixedIndoorUnitDivision = iu.MasterDivision
                '結果格納クラスの初期化
                Dim addcalcIUResult As Decimal = 1
                Dim ret_value_D2I As Decimal = 1
                Dim ret_value_DZ As Decimal = 1
                Dim ret_value_D As Decimal = 1
                Dim ret_value_IZ As Decimal = 1
                Dim ret_value_I As Decimal = 1
                iuResultCool = Nothing

                ' The result objects are fetched or created before any field is set, so both
                ' dictionaries always hold an entry for this unit after this point.
                If Not _resultCool_SOLVIMEX.ContainsKey(iu.Key.ToString) Then
                    _resultCool_SOLVIMEX.Add(iu.Key.ToString, New calcIUResult)
                End If

                iuResultCool = _resultCool_SOLVIMEX(iu.Key.ToString)
                iuResultCool.iu = iu
                iuResultHeat = Nothing
                If Not _resultHeat_SOLVIMEX.ContainsKey(iu.Key.ToString) Then
                    _resultHeat_SOLVIMEX.Add(iu.Key.ToString, New calcIUResult)
                End If
                iuResultHeat = _resultHeat_SOLVIMEX(iu.Key.ToString)
                iuResultHeat.iu = iu

                '冷房時の結果計算を行う
                iuResultCool.室内外ユニットNo = iu.Key
                If iu.Master(False) IsNot Nothing Then
                    iuResultCool.室内外機器名称 = iu.Master(False).ModelName
                    iuResultCool.室内機形名 = iu.Master(False).ModelName
                Else
                    iuResultCool.室内外機器名称 = ""
                    iuResultCool.室内機形名 = ""
                End If

                ' For an air-handling unit the indoor temperature correction is fixed at 1; only
                ' pipe, fan and altitude factors vary on the cooling side.
                iuResultCool.室内温度Factor = 1
                iuResultCool.室内温度FactorNoSoft = 1
                iuResultCool.室内温度FactorOrg = 1
                iuResultCool.室内乾球温度 = iu.Temperature.DB.Cooling
                iuResultCool.室外湿球温度 = iu.Temperature.WB.Cooling
                iuResultCool.室内相対湿度 = iu.Temperature.RH.Cooling
                iuResultCool.Fan補正設定 = iu.FanSpeed
                iuResultCool.FanFactor = iu.FanSpeedDetail.Cool.Factor(iu.FanSpeed)
                iuResultCool.FanSensibleFactor = iu.FanSpeedDetail.Sensible.Factor(iu.FanSpeed)
                iuResultCool.AltitudeFactor = _ts.Document.Properties.AltitudeCoefIndoorCool
                ' The sensible heat coefficient comes from the first region and the indoor
                ' wet-bulb and dry-bulb cooling temperatures; it is used later to derive SHF.
                iuResultCool.SHC = ConvertValue.ShcFactor(_ts.Document.Properties.FirstRegion, iu.Temperature.WB.Cooling, iu.Temperature.DB.Cooling)

                '暖房時の結果計算を行う
                If iu.Master(False) IsNot Nothing Then
                    iuResultHeat.室内外機器名称 = iu.Master(False).ModelName
                    iuResultHeat.室内機形名 = iu.Master(False).ModelName
                Else
                    iuResultHeat.室内外機器名称 = ""
                    iuResultHeat.室内機形名 = ""
                End If

                iuResultHeat.E_室内温度 = iu.Temperature.DB.Heating
                iuResultHeat.室内温度Factor = 1
                iuResultHeat.室内温度FactorOrg = 1
                iuResultHeat.室内乾球温度 = iu.Temperature.DB.Heating
                iuResultHeat.室内相対湿度 = iu.Temperature.RH.Cooling
                iuResultHeat.Fan補正設定 = iu.FanSpeed
                iuResultHeat.FanFactor = iu.FanSpeedDetail.Heat.Factor(iu.FanSpeed)
                iuResultHeat.AltitudeFactor = _ts.Document.Properties.AltitudeCoefIndoorHeat

                '落差
                Dim I_pipeH As Decimal = 0
                ' The height difference is the unit elevation with its sign inverted: an elevation
                ' of 4 gives -4, an elevation of -4 gives 4, and 0 stays 0.
                If iu.Elevation = 0 Then
                    'メイン用
                    I_pipeH = 0.0
                ElseIf iu.Elevation > 0 Then
                    I_pipeH = -iu.Elevation 'オーナーで吸収
                Else
                    I_pipeH = Math.Abs(iu.Elevation)
                End If

                ' The DZ formula gives the elevation weighting; if it fails the weighting is 0, so
                ' the elevation then adds no length.
                If Not FixedActualCapacityCalculations.GetFactor(fouSys.FormulaDZ, T_pipeLength, ret_value_DZ, I_pipeH, Nothing, Nothing, Nothing) Then
                    ret_value_DZ = 0
                End If

                ' The D formula gets the length plus the weighted height difference, once as an
                ' absolute value and once signed. Example: length 28, DZ 0.5 and height -4 give 30
                ' and 26. If the lookup fails the factor is 1.
                If Not FixedActualCapacityCalculations.GetFactor(fouSys.FormulaD, T_pipeLength + Math.Abs(ret_value_DZ * I_pipeH), ret_value_D, T_pipeLength + ret_value_DZ * I_pipeH, Nothing, Nothing, Nothing) Then
                    ret_value_D = 1
                End If
                ' With no D2I formula the pipe factor is the D factor itself; otherwise D2I turns
                ' the D factor into the indoor pipe factor, and a failed lookup gives 1.
                If String.IsNullOrEmpty(fouSys.FormulaD2I) Then
                    addcalcIUResult = ret_value_D
                Else
                    If Not FixedActualCapacityCalculations.GetFactor(fouSys.FormulaD2I, ret_value_D, addcalcIUResult, ret_value_D, 1, Nothing, Nothing) Then
                        addcalcIUResult = 1
                    End If
                End If

                ' The cooling pipe factor is capped at 1, so pipe length can only lower capacity
                ' before any softening.
                If 1.0 < addcalcIUResult Then
                    addcalcIUResult = 1
                End If
                iuResultCool.H_室外_室内_配管相当長 = T_pipeLength
                iuResultCool.I_室外上_室内下_落差 = I_pipeH
                iuResultCool.I_室外上_室内下_落差補正 = Math.Abs(ret_value_DZ)
                iuResultCool.J_室外_室内_落差考慮配管長 = T_pipeLength + Math.Abs(ret_value_DZ * I_pipeH)
                iuResultCool.配管FactorOrg = ret_value_D
                iuResultCool.配管Factor = addcalcIUResult
                iuResultCool.配管FactorNoSoft = addcalcIUResult

                ' Softening raises the capped factor by a percentage margin. Example: with
                ' SafetyPipe2 at 5 and level 2, 0.95 becomes 0.95 × 105 / 100 = 0.9975. Levels
                ' other than 2 and 3 add no margin, and no cap is applied again here.
                If _calcSoftening Then
                    Select Case Me.TubingSystem.OwnerCollection.Document.Softing2Level
                        Case 2
                            iuResultCool.配管Factor = (addcalcIUResult * (100 + Me.TubingSystem.GetTypicalFixedOutdoorUnit().SafetyPipe2)) / 100
                        Case 3
                            iuResultCool.配管Factor = (addcalcIUResult * (100 + Me.TubingSystem.GetTypicalFixedOutdoorUnit().SafetyPipe3)) / 100
                    End Select

                    ' The LC special lift factor is applied after the Softing2Level margin, so
                    ' both percentages compound.
                    If RootConstants.IsLcChecker Then
                        iuResultCool.配管Factor = (iuResultCool.配管Factor * (100 + Me.TubingSystem.LiftIUCoolSpecialFactor)) / 100
                    End If
                End If

                '2007/10/15追加：機能を無効にする場合の処理追加
                If Not _ts.Document.IsPipingRuleChecked OrElse RootConstants.IsSimpleMode Then
                    ' With the piping rule off or in simple mode, every earlier pipe result is
                    ' overwritten with 1, whatever the softening produced.
                    iuResultCool.配管FactorOrg = 1
                    iuResultCool.配管Factor = 1
                End If

                ' The heating elevation weighting uses the IZ formula with the same fallback of 0
                ' as the cooling DZ step.
                If Not FixedActualCapacityCalculations.GetFactor(fouSys.FormulaIZ, T_pipeLength, ret_value_IZ, I_pipeH, Nothing, Nothing, Nothing) Then
                    ret_value_IZ = 0
                End If

                If Not FixedActualCapacityCalculations.GetFactor(fouSys.FormulaI, T_pipeLength + Math.Abs(ret_value_IZ * I_pipeH), ret_value_I, T_pipeLength + ret_value_IZ * I_pipeH, Nothing, Nothing, Nothing) Then
                    ret_value_I = 1
                End If

                iuResultHeat.H_室外_室内_配管相当長 = T_pipeLength
                iuResultHeat.I_室外上_室内下_落差 = I_pipeH
                iuResultHeat.I_室外上_室内下_落差補正 = Math.Abs(ret_value_IZ)
                iuResultHeat.J_室外_室内_落差考慮配管長 = T_pipeLength + Math.Abs(ret_value_IZ * I_pipeH)

                ' A heating factor above 1 is capped and flagged, so the result shows that the
                ' formula's value was cut.
                If 1.0 < ret_value_I Then
                    iuResultHeat.配管FactorIsCeiling = True
                    ret_value_I = 1
                End If

                iuResultHeat.配管Factor = ret_value_I
                iuResultHeat.配管FactorOrg = ret_value_I
                iuResultHeat.配管FactorNoSoft = ret_value_I

                ' After the LC percentage the heating factor is capped at 1 again, unlike the
                ' cooling factor.
                If _calcSoftening Then
                    If RootConstants.IsLcChecker Then
                        iuResultHeat.配管Factor = (iuResultHeat.配管Factor * (100 + Me.TubingSystem.LiftIUHeatSpecialFactor)) / 100
                    End If
                    If 1.0 < iuResultHeat.配管Factor Then
                        iuResultHeat.配管Factor = 1
                    End If
                End If

                '2007/10/15追加：機能を無効にする場合の処理追加
                If Not _ts.Document.IsPipingRuleChecked OrElse RootConstants.IsSimpleMode Then
                    ' This overrides the heating pipe factors with 1 in the same way as the
                    ' cooling override above.
                    iuResultHeat.配管FactorOrg = 1
                    iuResultHeat.配管Factor = 1
                End If

                Dim rqadCapacity As Decimal = 0
                Dim rqadSensible As Decimal = 0
                Dim rqhdCapacity As Decimal = 0

                ' The heating load comes from the room when the unit has one, otherwise from the
                ' unit's own required value; only the heating load is used in the checks below.
                If iu.Room IsNot Nothing Then
                    rqadCapacity = iu.Room.LoadCooling
                    rqadSensible = iu.Room.LoadSensible
                    rqhdCapacity = iu.Room.LoadHeating
                Else
                    rqadCapacity = iu.RequiredCooling
                    rqadSensible = iu.RequiredSensible
                    rqhdCapacity = iu.RequiredHeating
                End If

                '初期化
                _resultOuCool.Initialize()
                ' The shared outdoor result objects are reset on each pass, so values from a
                ' rejected outdoor model do not carry over.
                _resultOuHeat.Initialize()

                '2007/10/15追加：機能を無効にする場合の処理追加
                If Not _ts.Document.IsPipingRuleChecked OrElse RootConstants.IsSimpleMode Then
                    ' When piping rules are off, the outdoor pipe factors are forced to 1 and the
                    ' temperature and pipe data from the indoor results are not copied.
                    _resultOuCool.Pipe_FactorOrg = 1
                    _resultOuCool.Pipe_Factor = 1
                    _resultOuHeat.Pipe_FactorOrg = 1
                    _resultOuHeat.Pipe_Factor = 1
                Else
                    '冷房の温度と配管長補正
                    If iu.DxCorrect_Cool Then
                        ' Only units flagged for DX correction pass their indoor temperature and
                        ' pipe data to the outdoor result; otherwise those fields keep their reset
                        ' values.
                        _resultOuCool.IT_FactorOrg = iuResultCool.室内温度FactorOrg
                        _resultOuCool.IT_FactorNoSoft = iuResultCool.室内温度FactorOrg
                        _resultOuCool.IT_Factor = iuResultCool.室内温度FactorOrg
                        If _calcSoftening Then
                            ' The softened temperature factor, increased by the LC percentage, is
                            ' capped at 1.2 only when Softing2Level is 2 or 3.
                            _resultOuCool.IT_Factor = CarrierMESoftning_IU(iu, iuResultCool.室内温度FactorOrg)
                            'LCの場合
                            If RootConstants.IsLcChecker Then
                                _resultOuCool.IT_Factor = (_resultOuCool.IT_Factor * (100 + Me.TubingSystem.TempIUCoolSpecialFactor)) / 100
                            End If
                            If 1.2D < _resultOuCool.IT_Factor Then
                                Select Case Me.TubingSystem.OwnerCollection.Document.Softing2Level
                                    Case 2, 3
                                        _resultOuCool.IT_Factor = 1.2D
                                End Select
                            End If


                        End If
                        ' E_室内温度 is never set on the cooling result in this routine, so this
                        ' copies whatever value the object already holds.
                        _resultOuCool.IT_MIN_IWBT = iuResultCool.E_室内温度
                        _resultOuCool.PipeH2 = iuResultCool.I_室外上_室内下_落差
                        _resultOuCool.PipeH_Factor = iuResultCool.I_室外上_室内下_落差補正
                        _resultOuCool.PipeLengthMax = iuResultCool.H_室外_室内_配管相当長
                        _resultOuCool.PipeLengthCorrected = iuResultCool.J_室外_室内_落差考慮配管長
                        _resultOuCool.Pipe_FactorOrg = iuResultCool.配管FactorOrg
                        _resultOuCool.Pipe_Factor = iuResultCool.配管Factor
                    End If

                    '暖房の温度補正と配管補正
                    If iu.DxCorrect_Heat Then
                        ' For heating, the current temperature factor is copied as IT_Factor and
                        ' no softening is applied here.
                        _resultOuHeat.IT_FactorOrg = iuResultHeat.室内温度FactorOrg
                        _resultOuHeat.IT_FactorNoSoft = iuResultHeat.室内温度FactorOrg
                        _resultOuHeat.IT_Factor = iuResultHeat.室内温度Factor
                        _resultOuHeat.IT_MIN_IWBT = iuResultHeat.E_室内温度
                        _resultOuHeat.PipeH2 = iuResultHeat.I_室外上_室内下_落差
                        _resultOuHeat.PipeH_Factor = iuResultHeat.I_室外上_室内下_落差補正
                        _resultOuHeat.PipeLengthMax = iuResultHeat.H_室外_室内_配管相当長
                        _resultOuHeat.PipeLengthCorrected = iuResultHeat.J_室外_室内_落差考慮配管長
                        ' The outdoor heating pipe factor starts from the unsoftened indoor value;
                        ' the LC percentage is then applied and the result is capped at 1.
                        _resultOuHeat.Pipe_Factor = iuResultHeat.配管FactorOrg
                        _resultOuHeat.Pipe_FactorOrg = iuResultHeat.配管FactorOrg
                        If _calcSoftening Then
                            If RootConstants.IsLcChecker Then
                                _resultOuHeat.Pipe_Factor = (_resultOuHeat.Pipe_Factor * (100 + Me.TubingSystem.LiftIUHeatSpecialFactor)) / 100
                            End If
                        End If
                        If 1.0 < _resultOuHeat.Pipe_Factor Then
                            _resultOuHeat.Pipe_Factor = 1
                        End If
                    End If
                End If

                ' Cooling factors are keyed on the outdoor dry-bulb temperature and heating
                ' factors on the outdoor wet-bulb temperature.
                _resultOuCool.OT_MIN = _ts.OuterDesignCondition.DB.Cooling
                _resultOuHeat.OT_MIN = _ts.OuterDesignCondition.WB.Heating
                ' FormulaB gives the outdoor-air cooling factor, and a failed lookup gives 1.
                If Not FixedActualCapacityCalculations.GetFactor(fouSys.FormulaB, _resultOuCool.OT_MIN, _resultOuCool.ODB_Factor, _resultOuCool.OT_MIN, Nothing, Nothing, Nothing) Then
                    _resultOuCool.ODB_Factor = 1
                End If

                ' The raw factor is kept in Org and NoSoft before softening, so later formulas
                ' such as D2O receive the raw value.
                _resultOuCool.ODB_FactorOrg = _resultOuCool.ODB_Factor
                _resultOuCool.ODB_FactorNoSoft = _resultOuCool.ODB_Factor
                If _calcSoftening Then
                    _resultOuCool.ODB_Factor = CarrierMESoftning_OU(_resultOuCool.ODB_Factor)

                    'LCの場合
                    If RootConstants.IsLcChecker Then
                        _resultOuCool.ODB_Factor = (_resultOuCool.ODB_Factor * (100 + Me.TubingSystem.TempOUCoolSpecialFactor)) / 100
                    End If
                    ' The softened outdoor cooling factor is capped at 1.2 only when Softing2Level
                    ' is 2 or 3; other levels leave it uncapped.
                    If 1.2D < _resultOuCool.ODB_Factor Then
                        Select Case Me.TubingSystem.OwnerCollection.Document.Softing2Level
                            Case 2, 3
                                _resultOuCool.ODB_Factor = 1.2D
                        End Select
                    End If
                End If

                ' The high-heating formula is used only when high heating is on and the formula is
                ' neither empty nor "-"; otherwise the normal FormulaG applies.
                If _ts.HighHeating AndAlso fouSys.FormulaG_High IsNot Nothing AndAlso fouSys.FormulaG_High <> "" AndAlso fouSys.FormulaG_High <> "-" Then
                    If Not FixedActualCapacityCalculations.GetFactor(fouSys.FormulaG_High, _resultOuHeat.OT_MIN, _resultOuHeat.ODB_Factor, _resultOuHeat.OT_MIN, Nothing, Nothing, Nothing) Then
                        _resultOuHeat.ODB_Factor = 1
                    End If
                Else
                    If Not FixedActualCapacityCalculations.GetFactor(fouSys.FormulaG, _resultOuHeat.OT_MIN, _resultOuHeat.ODB_Factor, _resultOuHeat.OT_MIN, Nothing, Nothing, Nothing) Then
                        _resultOuHeat.ODB_Factor = 1
                    End If
                End If

                ' The heating outdoor factor gets only the LC percentage and the conditional 1.2
                ' cap, with no softening function.
                _resultOuHeat.ODB_FactorOrg = _resultOuHeat.ODB_Factor
                _resultOuHeat.ODB_FactorNoSoft = _resultOuHeat.ODB_Factor
                If _calcSoftening Then
                    'LCの場合
                    If RootConstants.IsLcChecker Then
                        _resultOuHeat.ODB_Factor = (_resultOuHeat.ODB_Factor * (100 + Me.TubingSystem.TempOUHeatSpecialFactor)) / 100
                    End If
                    If 1.2D < _resultOuHeat.ODB_Factor Then
                        Select Case Me.TubingSystem.OwnerCollection.Document.Softing2Level
                            Case 2, 3
                                _resultOuHeat.ODB_Factor = 1.2D
                        End Select
                    End If
                End If

                ' D2O recomputes the outdoor cooling pipe factor from the raw pipe, temperature
                ' and outdoor-air factors; without the formula the copied indoor value stays as it
                ' is.
                If fouSys.FormulaD2O IsNot Nothing AndAlso fouSys.FormulaD2O <> "" Then
                    ' A pipe factor of 0, which is what remains when no indoor data was copied, is
                    ' fed to the formula as 1.
                    If _resultOuCool.Pipe_FactorOrg = 0 Then
                        _resultOuCool.Pipe_FactorOrg = 1
                    End If
                    If Not FixedActualCapacityCalculations.GetFactor(fouSys.FormulaD2O, _resultOuCool.Pipe_FactorOrg, _resultOuCool.Pipe_Factor, _resultOuCool.Pipe_FactorOrg, _resultOuCool.IT_FactorOrg,
                    _resultOuCool.IT_FactorOrg, _resultOuCool.ODB_FactorOrg) Then
                        _resultOuCool.Pipe_Factor = 1
                    End If

                    ' Softening on the D2O result uses the same Softing2Level margins and LC
                    ' percentage as the indoor pipe factor, and the result is capped at 1
                    ' afterwards.
                    If _calcSoftening Then
                        Select Case Me.TubingSystem.OwnerCollection.Document.Softing2Level
                            Case 2
                                _resultOuCool.Pipe_Factor = (_resultOuCool.Pipe_Factor * (100 + Me.TubingSystem.GetTypicalFixedOutdoorUnit().SafetyPipe2)) / 100
                            Case 3
                                _resultOuCool.Pipe_Factor = (_resultOuCool.Pipe_Factor * (100 + Me.TubingSystem.GetTypicalFixedOutdoorUnit().SafetyPipe3)) / 100
                        End Select

                        'LCの場合
                        If RootConstants.IsLcChecker Then
                            _resultOuCool.Pipe_Factor = (_resultOuCool.Pipe_Factor * (100 + Me.TubingSystem.LiftIUCoolSpecialFactor)) / 100
                        End If

                    End If
                    If 1.0 < _resultOuCool.Pipe_Factor Then
                        _resultOuCool.Pipe_Factor = 1
                    End If
                End If

                ' Defrost applies only to heating; the cooling defrost factor is fixed at 1.
                _resultOuCool.Defrost_Factor = 1
                If Not FixedActualCapacityCalculations.GetFactor(fouSys.FormulaK, _resultOuHeat.OT_MIN, _resultOuHeat.Defrost_Factor, _resultOuHeat.OT_MIN, Nothing, Nothing, Nothing) Then
                    _resultOuHeat.Defrost_Factor = 1
                End If

                _resultOuCool.Altitude_Factor = _ts.Document.Properties.AltitudeCoefIndoorCool

                _resultOuHeat.Altitude_Factor = _ts.Document.Properties.AltitudeCoefIndoorHeat


                ' With a single indoor unit there is no diversity, so every diversity factor is 1.
                _resultOuCool.StdDiversityFactor = 1
                _resultOuCool.DiversityDashFactor = 1
                _resultOuHeat.StdDiversityFactor = 1
                _resultOuHeat.DiversityDashFactor = 1

                '冷房時算定
                '冷房時性能(バイパス機能付き)
                Dim ouTevatemp As Decimal = Me.TubingSystem.AhuTevaTemperature
                ' Cooling capacity comes from the performance table at the AHU evaporating
                ' temperature and the outdoor dry-bulb temperature, at a ratio of 100.
                Dim fuMakerRatio As Decimal = 100

                ' Only the first returned value is used. If the table has no entry, the corrected
                ' cooling capacity is 0, which fails the auto-size check below.
                Dim result As Decimal() = FixedDatas.PerformanceData.GetPerformanceDataValue(0, fouSys.Key, ouTevatemp, _ts.OuterDesignCondition.DB.Cooling, fuMakerRatio)
                If result Is Nothing Then
                    _resultOuCool.Corrected = 0
                Else
                    _resultOuCool.Corrected = result(0) * _resultOuCool.Pipe_Factor
                End If

                ' Heating capacity is the rated capacity multiplied by every heating factor.
                ' Example: 10 with factors of 0.9 and 0.8 and the rest at 1 gives 7.2.
                _resultOuHeat.Corrected = fouSys.HeatCapacity(Me.TubingSystem.UseHeatMax) * _resultOuHeat.IT_Factor * _resultOuHeat.ODB_Factor * _resultOuHeat.Pipe_Factor * _resultOuHeat.Defrost_Factor * _resultOuHeat.Altitude_Factor * _resultOuHeat.FinalDiversityFactor


                ' An outdoor model is accepted when both corrected capacities reach the scaled
                ' required loads; otherwise Continue Do goes straight to the next candidate and
                ' skips the indoor sizing.
                If _ts.OutdoorunitAutoSize Then
                    If Not isAutoSizeOuOk Then
                        If _resultOuCool.Corrected < _ts.AhuRequireCooling * opRatio OrElse _resultOuHeat.Corrected < rqhdCapacity * opRatio Then
                            Continue Do
                        Else
                            isAutoSizeOuOk = True
                        End If
                    End If
                Else
                    isAutoSizeOuOk = True
                End If

                ' Indoor auto-sizing tries every fixed indoor model that matches the unit's model
                ' name, smallest Order first; units excluded from auto-size, or with auto-size
                ' off, try only their current model.
                Dim ius As New List(Of FixedIndoorUnit)
                Dim chkFlag As Boolean = False
                If _ts.IndoorunitAutoSize Then
                    If Not iu.ExclideAutoSize Then
                        chkFlag = True
                        Dim iuorder As IOrderedEnumerable(Of FixedIndoorUnit) = FixedDatas.IndoorUnits.Where(AddressOf iu.CheckModelName).OrderBy(Function(fiu) fiu.Order)
                        If iuorder.Any Then
                            ius = iuorder.ToList
                        End If
                    Else
                        ius.Add(iu.Master(False))
                    End If
                Else
                    ius.Add(iu.Master(False))
                End If

                'iuXOrderをループ基点とする.
                For Each iuFim As FixedIndoorUnit In ius
                    ' Each candidate is written into the unit's master, so the model left there
                    ' after the loop is the one that passed or the last one tried.
                    iu.Master(False) = iuFim
                    iuResultCool.IsOverCapacity = False
                    iuResultHeat.IsOverCapacity = False
                    If iu.Master(False) IsNot Nothing Then
                        ' Rated cooling capacity is scaled by the temperature, pipe, fan and
                        ' altitude factors. Example: 10 × 1 × 0.95 × 1 × 1 gives 9.5.
                        iu.CapabilityCooling = iu.Master(False).CoolCapacity * iuResultCool.室内温度Factor * iuResultCool.配管Factor * iuResultCool.FanFactor * iuResultCool.AltitudeFactor
                        If iu.Master(False).CoolCapacity * iuResultCool.室内温度Factor <> 0 Then
                            ' SHF is the rated sensible share adjusted by SHC. Example: sensible
                            ' 7, cooling 10, SHC 1 gives 0.7. When the denominator is 0, SHC is
                            ' used as it is.
                            iuResultCool.SHF = iu.Master(False).SenesibleCapacity * iuResultCool.SHC / (iu.Master(False).CoolCapacity * iuResultCool.室内温度Factor)
                        Else
                            iuResultCool.SHF = iuResultCool.SHC
                        End If
                        Dim capShF As Decimal = iu.Master(False).CoolCapacity * iuResultCool.室内温度Factor * iuResultCool.SHF
                        iu.CapabilitySensible = iu.Master(False).CoolCapacity * iuResultCool.室内温度Factor * iuResultCool.配管Factor * iuResultCool.SHF * iuResultCool.FanSensibleFactor * iuResultCool.AltitudeFactor

                        If Not iu.IsCoolingOnly Then
                            iu.CapabilityHeating = iu.Master(False).HeatCapacity(_ts.UseHeatMax) * iuResultHeat.室内温度Factor * iuResultHeat.配管Factor * iuResultHeat.FanFactor * iuResultHeat.AltitudeFactor
                        End If
                    Else
                        iuResultCool.SHF = 0
                        iu.CapabilityCooling = 0
                        iu.CapabilitySensible = 0
                        iu.CapabilityHeating = 0
                    End If
                    ' The SLC ratio is the corrected outdoor capacity over the indoor rated
                    ' capacity, capped at 1. An outdoor value of 9 on an indoor of 10 gives 0.9,
                    ' while 12 on 10 gives 1.
                    If iu.Master(False).CoolCapacity <> 0 Then
                        _resultOuCool.CalcSLC = _resultOuCool.Corrected / iu.Master(False).CoolCapacity
                    Else
                        _resultOuCool.CalcSLC = 1.0
                    End If
                    If 1 < _resultOuCool.CalcSLC Then
                        _resultOuCool.FinalSLC = 1
                    Else
                        _resultOuCool.FinalSLC = _resultOuCool.CalcSLC
                    End If

                    If iu.Master(False).HeatCapacity(_ts.UseHeatMax) <> 0 Then
                        _resultOuHeat.CalcSLC = _resultOuHeat.Corrected / iu.Master(False).HeatCapacity(_ts.UseHeatMax)
                    Else
                        _resultOuHeat.CalcSLC = 1.0
                    End If

                    If 1 < _resultOuHeat.CalcSLC Then
                        _resultOuHeat.FinalSLC = 1
                    Else
                        _resultOuHeat.FinalSLC = _resultOuHeat.CalcSLC
                    End If
                    ' Because of the capped ratio, the corrected capacity is the smaller of the
                    ' indoor rating and the corrected outdoor capacity: 9 in the first example
                    ' above, 10 in the second.
                    Dim v As Decimal = 0
                    If iu.Master(False) IsNot Nothing Then
                        v = iu.Master(False).CoolCapacity * _resultOuCool.FinalSLC
                    End If
                    iu.CorrectedCooling = v
                    iu.CorrectedSensible = 0
                    ' A cooling-only unit gets 0 corrected heating, so in the check below it
                    ' passes only when the heating load is 0 or less.
                    If iu.IsCoolingOnly Then
                        iu.CorrectedHeating = 0
                    Else
                        v = 0
                        If iu.Master(False) IsNot Nothing Then
                            v = iu.Master(False).HeatCapacity(_ts.UseHeatMax) * _resultOuHeat.FinalSLC
                        End If
                        iu.CorrectedHeating = v
                    End If

                    ' Without auto-sizing, any candidate counts as acceptable. With auto-sizing,
                    ' the first candidate that meets both scaled loads clears the flags and ends
                    ' the search.
                    If chkFlag Then
                        If Not isAutoSizeIuOk Then
                            If iu.CorrectedCooling >= _ts.AhuRequireCooling * opRatio AndAlso iu.CorrectedHeating >= rqhdCapacity * opRatio Then
                                iuResultCool.IsOverCapacity = False
                                iuResultHeat.IsOverCapacity = False
                                iuResultCool.IsRequiredOverMaxIuCapacity = False
                                iuResultHeat.IsRequiredOverMaxIuCapacity = False
                                isAutoSizeIuOk = True
                                Exit For
                            Else
                                ' A candidate that falls short marks both results as over
                                ' capacity; if no candidate passes, those flags stay set for the
                                ' last one tried.
                                iuResultCool.IsOverCapacity = True
                                iuResultHeat.IsOverCapacity = True
                                iuResultCool.IsRequiredOverMaxIuCapacity = True
                                iuResultHeat.IsRequiredOverMaxIuCapacity = True
                            End If
                        End If
                    Else
                        isAutoSizeIuOk = True
                    End If
                Next

                ' The summary results get the required loads and the corrected indoor capacities
                ' of the model chosen in the indoor loop.
                ResultOU_Cool.Required = _ts.AhuRequireCooling
                ResultOU_Heat.Required = rqhdCapacity

                ResultOU_Cool.CorrectedIUSum = iu.CorrectedCooling
                ResultOU_Heat.CorrectedIUSum = iu.CorrectedHeating

                ' The search stops only when both checks have passed. Otherwise the next outdoor
                ' candidate is tried until the list runs out, and the last pass's values remain.
                If isAutoSizeOuOk AndAlso isAutoSizeIuOk Then Exit Do

            Loop Until i = ousys.Count
        End If

        ' Reached after a normal loop end and on the two early exits before the loop, but not on
        ' the exit taken when no main tube exists.
        _isBusy = False

    End Sub

#End Region

End Class
