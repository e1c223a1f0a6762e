' Works out candidate outdoor units and corrected capacities for one tubing system, reading the
' system, its document properties and the fixed master data. GetAutoSizeOu_AFA filters outdoor
' units by division, region and cycle, orders them by Order and keeps one unit per capacity code.
' FindDefaultOu_AFA and GetCombinedOuKey_AFA pick a unit from that list. GetCombinedOuKey_AFA
' compares the summed indoor capacity codes with each candidate's capacity code. CalculationLC
' multiplies rated values by correction factors, while CalculationRAC copies rated values
' unchanged. Both write the same figures to every indoor unit and to the shared
' _resultOuCool/_resultOuHeat objects, guarded by the _isBusy flag.
Option Strict On
Imports VALVIRIO.SystemDrawing.Model.FixedDatas
Partial Public Class CalculationActualCapacity

#Region " #1 能力計算"

    ''' <summary>
    ''' 自動サイズ選定の対象となり得る室外機の一覧を取得します.
    ''' </summary>
    ''' <returns>
    ''' 自動サイズ選定の対象となり得る室外機の一覧です.
    ''' 「CapacityCodeの重複が出ない範囲で Order が小さい」機種が使用されます.
    ''' </returns>
    ''' <remarks></remarks>
    Private Function GetAutoSizeOu_AFA() As List(Of FixedOutdoorUnit)
        ' Units are added in ascending Order, so the returned list keeps that order; no match
        ' gives an empty list, never Nothing.
        Dim ulist As New List(Of FixedOutdoorUnit)

        Dim skey = Me._ts.SystemDivisionKey
        Dim region = Me._ts.Document.Properties.SecondRegion
        Dim cycle = Me._ts.Document.Properties.Cycle

        ' Sorting by Order before deduplication makes the first unit seen for each capacity code
        ' the one with the lowest Order.
        Dim ous = FixedDatas.OutdoorUnits.Where(Function(fou) fou.Division.Key = skey AndAlso
                                                                fou.RegionKeys.Contains(region) AndAlso
                                                                fou.Cycle.Contains(cycle)).OrderBy(Function(fou) fou.Order)
        If ous.Any Then
            '能力コードの重複を防ぐため登録済み能力コードのコレクションを別途作成
            '一時変数
            Dim codes As New List(Of Decimal)

            For Each ou In ous
                ' Example: units with Order 1, 2, 3 and capacity codes 8, 8, 10 yield the units
                ' with Order 1 and 3.
                If Not codes.Contains(ou.CapacityCode) Then
                    codes.Add(ou.CapacityCode)
                    ulist.Add(ou)
                End If
            Next
        End If

        Return ulist
    End Function

    ''' <summary>
    ''' 自動サイズ選定の対象となり得る室外機の最初の機種を取得します.
    ''' </summary>
    ''' <returns>
    ''' 自動サイズ選定の対象となり得る室外機の一覧の最初の機種です.
    ''' 対象となる機種がない場合は Nothing を返します.
    ''' </returns>
    ''' <remarks></remarks>
    Private Function FindDefaultOu_AFA() As FixedOutdoorUnit

        Dim fou As FixedOutdoorUnit = Nothing

        ' Each call filters the master data again, so the result follows the current division,
        ' region and cycle.
        Dim ouList = GetAutoSizeOu_AFA()
        If ouList.Any Then
            fou = ouList.FirstOrDefault
        End If

        Return fou

    End Function

    ''' <summary>
    ''' 複数台とする場合の組み合わせで使用する代表室外機の器種コードを取得します.
    ''' </summary>
    ''' <returns>複数台とする場合の組み合わせで使用する代表室外機の器種コード</returns>
    ''' <remarks>
    ''' 複数台とする場合の組み合わせで使用する代表室外機を自動サイズ選定の対象となり得る機種の中から取得します.
    ''' ただし、対象となり得る機種が１つもなかった場合は「複数台とする場合の組み合わせ」は表示されないため
    ''' -1 を返します.
    ''' </remarks>
    Private Function GetCombinedOuKey_AFA(Optional ByVal isUtypeAllFresh As Boolean = False, Optional ByVal isSMMSinfinityAllFresh As Boolean = False) As Integer
        ' -1 survives only if the list is empty, if every candidate is skipped in the loops below,
        ' or if the all-fresh search finds no match.
        Dim result As Integer = -1

        Dim skey = Me._ts.SystemDivisionKey
        Dim region = Me._ts.Document.Properties.SecondRegion
        Dim cycle = Me._ts.Document.Properties.Cycle

        Dim autoOus = Me.GetAutoSizeOu_AFA()
        If autoOus.Any Then
            Dim iusCount = Me._ts.IndoorUnits.Count
            ' With no indoor units there is no capacity total to compare, so the lowest-Order unit
            ' is returned at once.
            If iusCount = 0 Then
                '室内機が１台も存在しない場合「自動サイズ選定の対象となり得る室外機の一覧」の最初の機種を返す
                Return autoOus.First.Key
            End If
            Dim capacityCodeTotal As Decimal = 0
            For Each iu In Me._ts.IndoorUnits
                ' Indoor units without a master add nothing to the total, but they still count in
                ' iusCount.
                If iu.Master(False) Is Nothing Then
                    'nop
                Else
                    capacityCodeTotal += iu.Master(False).CapacityCode
                End If
            Next

            '「自動サイズ選定の対象となり得る室外機の一覧」から能力比の範囲に収まるものを検索します.
            Dim candidateOus = autoOus.Where(Function(f)
                                                 ' A candidate must allow at least as many units as
                                                 ' there are indoor units; the Where keeps the
                                                 ' ascending Order of autoOus.
                                                 Return f.UnitCount >= iusCount
                                             End Function)

            Dim ApplyUTypeNewLogic As Boolean = False
            'Ｕタイプ注意喚起機能： Ｕタイプ 盤登録かどうに関わらず降順表示、倍半分しかない場合の対応
            If Not candidateOus.Any Then
                ' When no unit has enough UnitCount and the flag is set, every auto-size unit is
                ' tried instead, and the lower ratio bound is later forced to 90.
                If Me._ts.ApplyUTypeAFA_NewLogic Then
                    '台数不足の場合には降順表示部分
                    candidateOus = autoOus
                    ApplyUTypeNewLogic = True
                End If
            End If

            '対象機種がある場合の処理
            If candidateOus.Any Then
                ' Ｕタイプ冷媒切り替え台数取得関数の変更分のロジック（Ｕ、Ｉ、Ｈジュニア２シリーズ対応）
                If isUtypeAllFresh OrElse isSMMSinfinityAllFresh Then

                    ' 関数を流用して、Ｕタイプ、ＳＭＭＳインフィニティシリーズの対応
                    ' ※能力で昇順に並んでおり、上限能力以下で最大の能力となる台数を選択する
                    Dim minFreshDifference As Double = -1.0
                    Dim diff As Decimal
                    ' The all-fresh search picks the unit whose capacity code is closest below or
                    ' equal to the cap (48, or 52 for the infinity case) with UnitCount of 2 or
                    ' less. Example: codes 40, 46, 50 with cap 48 give the unit with 46, because
                    ' its difference of 2 is smallest and 50 is over the cap. On equal differences
                    ' the earlier unit is kept.
                    Dim maxCapacity As Decimal = 48

                    If isSMMSinfinityAllFresh Then
                        maxCapacity = 52
                    End If

                    For Each fou In candidateOus
                        If fou.CapacityCode <> 0 AndAlso fou.CapacityCode <= maxCapacity AndAlso fou.UnitCount <= 2 Then
                            diff = maxCapacity - fou.CapacityCode
                            If (minFreshDifference < 0 OrElse minFreshDifference > diff) Then
                                result = fou.Key
                                minFreshDifference = diff
                            End If
                        End If
                    Next

                Else
                    For Each c In candidateOus
                        If c.CapacityCode <> 0 Then
                            ' Ratio is the indoor total as a percentage of the candidate's code.
                            ' Example: total 36 against code 40 gives 90.
                            Dim ratio = capacityCodeTotal / c.CapacityCode * 100
                            ' CapacityRatioMin
                            Dim crmin As Decimal = c.CapacityRatioMin
                            Dim crmax As Decimal = Me._ts.AutoSizeCapacityRatio
                            '再度選定する能力比率はすべて90%と新規作成
                            If ApplyUTypeNewLogic Then
                                crmin = 90
                            End If
                            ' The first in-range candidate ends the loop. An out-of-range
                            ' candidate only sets result to the first candidate (ratio too low) or
                            ' the last candidate (ratio too high), and a later candidate can
                            ' overwrite that. Example: with limits 50 to 130 and a total of 36,
                            ' code 20 gives 180 and selects the last key; code 40 then gives 90
                            ' and selects itself.
                            Select Case True
                                Case ratio >= crmin AndAlso ratio <= crmax
                                    result = c.Key
                                    Exit For 'Foreachループを抜ける
                                Case ratio < crmin
                                    '昇順最初のものを確定する
                                    result = candidateOus.First.Key
                                Case ratio > crmax
                                    '降順最初のものを確定する
                                    result = candidateOus.Last.Key
                            End Select
                        End If
                    Next
                End If
            Else
                '対象となる機種がない場合
                result = autoOus.Last.Key '降順最初のもの
            End If

        End If

        Return result
    End Function

#Region " #1-2 馬力計算"
    ''' <summary>
    ''' LC計算を行います.
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub CalculationLC()

        '既に計算中の場合は処理を行わない
        If Me._isBusy Then Return

        'システムに属する室外機が１台も登録されていない場合はLC計算取得をスルー
        If Me.TubingSystem.OutdoorUnits.Count = 0 Then Return
        ' Every guard returns before _isBusy is set, so a skipped calculation leaves the flag and
        ' the previous results untouched.
        If Me.TubingSystem.SystemDivision Is Nothing Then Return
        If Me.TubingSystem.IndoorUnits.Count = 0 Then Return
        If Me.TubingSystem.IndoorUnits.First.IsDummy Then Return
        If Me.TubingSystem.IndoorUnits.First.Master(False) Is Nothing Then Return
        '馬力選定に使用する代表室外機の取得.
        Dim typicalOu = Me.TubingSystem.GetTypicalFixedOutdoorUnit
        If typicalOu Is Nothing Then Return

        Dim ldd As LCDetailData = Nothing
        ' ldd is filled from the typical outdoor unit's master key and the first indoor unit's
        ' master key; no data means nothing is recalculated.
        If Not Me.TubingSystem _
               .GetLCDetailData(ldd, Me.TubingSystem.OutdoorUnits.Typical.Master.Key, Me.TubingSystem.IndoorUnits.First.Master(False).Key) Then
            Return
        End If

        ' The flag makes a nested call to either calculation return immediately until the flag is
        ' cleared at the end.
        Me._isBusy = True

        Dim isCoolOnly As Boolean = False 'システムの機能
        If _ts.UnitType = UnitTypeKeys.CoolOnly Then
            isCoolOnly = True
        End If
        '通常の室内機（代表室外計算値結果)
        Dim iuResults() As calcIUResult = CalcIndoorUnitLC(Me.TubingSystem.OutdoorUnits.Typical, isCoolOnly)

        ' CalcIndoorUnitLC's array is read as index 0 for cooling and index 1 for heating.
        Dim iuResultCooling As calcIUResult = iuResults(0)
        Dim iuResultHeating As calcIUResult = iuResults(1)

        '室外機の能力計算
        '冷房
        Me._resultOuCool.Initialize()
        '暖房
        Me._resultOuHeat.Initialize()

        '③-2 冷房室外機能力計算
        '【最低外気湿球温度】を室外機能力計算.最低外気湿球温度に設定
        Me._resultOuCool.IT_MIN_IWBT = Me.TubingSystem.InnerDesignCondition.WB.Cooling
        '制限機能の出力

        If Not FixedActualCapacityCalculations.GetFactor(typicalOu.FormulaA, Me._resultOuCool.IT_MIN_IWBT, Me._resultOuCool.IT_Factor, Me._resultOuCool.IT_MIN_IWBT) Then
            Me._resultOuCool.IT_Factor = 1
        End If

        '低温平木断面積序数をsoftと分けておく
        Me._resultOuCool.IT_FactorOrg = Me._resultOuCool.IT_Factor
        Me._resultOuCool.IT_FactorNoSoft = Me._resultOuCool.IT_Factor
        '代表室外機の室内機の【<運転条件> 室内温度Factor】に反映
        iuResultCooling.室内温度Factor = Me._resultOuCool.IT_Factor

        '暖房
        '【最低外気湿球温度】を室外機能力計算.最低外気湿球温度に設定
        Me._resultOuHeat.IT_MIN_IWBT = Me.TubingSystem.InnerDesignCondition.DB.Heating
        ' Heating reads the indoor dry-bulb heating condition through formula F and falls back to
        ' 1 in the same way.
        If Not FixedActualCapacityCalculations.GetFactor(typicalOu.FormulaF, Me._resultOuHeat.IT_MIN_IWBT, Me._resultOuHeat.IT_Factor, Me._resultOuHeat.IT_MIN_IWBT) Then
            Me._resultOuHeat.IT_Factor = 1
        End If

        '低温平木断面積序数をsoftと分けておく
        Me._resultOuHeat.IT_FactorOrg = Me._resultOuHeat.IT_Factor
        Me._resultOuHeat.IT_FactorNoSoft = Me._resultOuHeat.IT_Factor
        '代表室外機の室内機の【<運転条件> 室内温度Factor】に反映
        iuResultHeating.室内温度Factor = Me._resultOuHeat.IT_Factor

        '冷房外気温度依存係数
        Me._resultOuCool.OT_MIN = Me.TubingSystem.OuterDesignCondition.DB.Cooling
        ' Outdoor cooling uses the dry-bulb cooling condition with formula B, and outdoor heating
        ' uses the wet-bulb heating condition with formula G; both fall back to 1.
        If Not FixedActualCapacityCalculations.GetFactor(typicalOu.FormulaB, Me._resultOuCool.OT_MIN, Me._resultOuCool.ODB_Factor, Me._resultOuCool.OT_MIN) Then
            Me._resultOuCool.ODB_Factor = 1
        End If
        Me._resultOuCool.ODB_FactorOrg = Me._resultOuCool.ODB_Factor
        Me._resultOuCool.ODB_FactorNoSoft = Me._resultOuCool.ODB_Factor

        '暖房外気温度依存係数
        Me._resultOuHeat.OT_MIN = Me.TubingSystem.OuterDesignCondition.WB.Heating
        If Not FixedActualCapacityCalculations.GetFactor(typicalOu.FormulaG, Me._resultOuHeat.OT_MIN, Me._resultOuHeat.ODB_Factor, Me._resultOuHeat.OT_MIN) Then
            Me._resultOuHeat.ODB_Factor = 1
        End If
        Me._resultOuHeat.ODB_FactorOrg = Me._resultOuHeat.ODB_Factor
        Me._resultOuHeat.ODB_FactorNoSoft = Me._resultOuHeat.ODB_Factor

        '一時変数定義
        Dim tempC As Decimal
        Dim tempH As Decimal
        '④-1 室外機能力計算
        '冷房能力(補正[kW])
        '代表室外機冷房定格[KW]*室内機計算.配管Factor*室内機計算.ファンFactor*室外機能力計算.外気温度依存係数*室内機能力計算.室内温度Factor*適用高度(冷房)
        tempC = (ldd.CoolRated *
                        iuResultCooling.配管Factor *
                        iuResultCooling.FanFactor *
                        Me._resultOuCool.ODB_Factor *
                        Me._resultOuCool.IT_Factor *
                        Me._ts.Document.Properties.AltitudeCoefOutdoorCool)
        tempC = Math.Max(0D, tempC)
        '③-1 暖房室外機能力計算
        '暖房能力(補正[kW])
        '代表室外機暖房定格[KW]*室内機計算.配管Factor*室内機計算.ファンFactor*室外機能力計算.外気温度依存係数*室内機能力計算.室内温度Factor*適用高度(暖房)
        tempH = (ldd.HeatRated *
                    iuResultHeating.配管Factor *
                    iuResultHeating.FanFactor *
                    Me._resultOuHeat.ODB_Factor *
                    Me._resultOuHeat.IT_Factor *
                    Me._ts.Document.Properties.AltitudeCoefOutdoorHeat)
        tempH = Math.Max(0D, tempH)

        '室内機各能力の算定
        Dim requiredCooling_ As Decimal = 0
        Dim requiredSensible_ As Decimal = 0
        Dim requiredHeating_ As Decimal = 0

        Dim isGuarded As Boolean = False
        Dim isNextGuarded As Boolean = False

        ' Every indoor unit gets the same corrected figures. Required loads are taken once from
        ' the first unit without a room and once from the first unit with a room, so whichever of
        ' those two comes later in the list wins. Example: units ordered (no room, room) report
        ' the room's loads.
        For Each IndoorUnitOFLoop In Me.TubingSystem.IndoorUnits
            'Capability項目に、結果:補正[kW]を設定
            IndoorUnitOFLoop.CapabilityCooling = tempC
            IndoorUnitOFLoop.CapabilityHeating = tempH
            IndoorUnitOFLoop.CapabilitySensible = iuResultCooling.SHC

            IndoorUnitOFLoop.CorrectedCooling = tempC
            IndoorUnitOFLoop.CorrectedHeating = tempH
            IndoorUnitOFLoop.CorrectedSensible = iuResultCooling.SHC

            If IndoorUnitOFLoop.Room Is Nothing Then
                If Not isNextGuarded Then
                    requiredCooling_ = IndoorUnitOFLoop.RequiredCooling
                    requiredSensible_ = IndoorUnitOFLoop.RequiredSensible
                    requiredHeating_ = IndoorUnitOFLoop.RequiredHeating
                    isNextGuarded = True
                End If
            Else
                If Not isGuarded Then
                    requiredCooling_ = IndoorUnitOFLoop.Room.LoadCooling
                    requiredSensible_ = IndoorUnitOFLoop.Room.LoadSensible
                    requiredHeating_ = IndoorUnitOFLoop.Room.LoadHeating
                    isGuarded = True
                End If
            End If
        Next


        ' The cool and heat result objects receive the same corrected and required figures that
        ' were written to the indoor units.
        Me._resultOuCool.SystemSensibleFactor = iuResultCooling.SH算出_冷房顕熱負荷
        Me._resultOuCool.SystemSensibleCorrect = iuResultCooling.SHC
        Me._resultOuCool.Corrected = tempC
        Me._resultOuHeat.Corrected = tempH
        Me._resultOuCool.Required = requiredCooling_
        Me._resultOuHeat.Required = requiredHeating_

        '配管相当　補正 = 基本補正　＊　Pipe_Factor

        Me._resultOuCool.PipeH2 = iuResultCooling.I_室外上_室内下_落差
        Me._resultOuCool.PipeH_Factor = iuResultCooling.I_室外上_室内下_落差補正
        Me._resultOuCool.PipeLengthMax = iuResultCooling.H_室外_室内_配管相当長
        Me._resultOuCool.PipeLengthCorrected = iuResultCooling.J_室外_室内_落差考慮配管長
        Me._resultOuCool.Pipe_Factor = iuResultCooling.配管Factor
        '低温平木断面積序数をsoftと分けておく
        Me._resultOuCool.Pipe_FactorOrg = iuResultCooling.配管FactorOrg

        ' In cool-only systems the heating pipe fields keep their values from Initialize.
        If Not isCoolOnly Then
            '配管相当　補正 = 基本補正　＊　Pipe_Factor
            Me._resultOuHeat.PipeH2 = iuResultHeating.I_室外上_室内下_落差
            Me._resultOuHeat.PipeH_Factor = iuResultHeating.I_室外上_室内下_落差補正
            Me._resultOuHeat.PipeLengthMax = iuResultHeating.H_室外_室内_配管相当長
            Me._resultOuHeat.PipeLengthCorrected = iuResultHeating.J_室外_室内_落差考慮配管長
            Me._resultOuHeat.Pipe_Factor = iuResultHeating.配管Factor
            '低温平木断面積序数をsoftと分けておく
            Me._resultOuHeat.Pipe_FactorOrg = iuResultHeating.配管FactorOrg
        End If

        ' Diversity is fixed at 100 percent, factor 1.00, for this calculation.
        Me._resultOuCool.StdDiversityValue = 100D
        Me._resultOuCool.StdDiversityFactor = 1.00D

        Me._resultOuCool.DiversityDashValue = 100
        Me._resultOuCool.DiversityDashFactor = 1.00D

        ' SLC is corrected over rated, for example 8.55 / 10 = 0.855. A zero rating skips the
        ' division and leaves the Initialize value. The final value is capped at 1.
        If ldd.CoolRated <> 0 Then
            Me._resultOuCool.CalcSLC = tempC / ldd.CoolRated
        End If
        If Me._resultOuCool.CalcSLC > 1 Then
            Me._resultOuCool.FinalSLC = 1
        Else
            Me._resultOuCool.FinalSLC = Me._resultOuCool.CalcSLC
        End If

        '除霜補正 = 基本補正　＊　Defrost_Factor
        Me._resultOuHeat.Defrost_Factor = 1.00D

        Me._resultOuHeat.StdDiversityValue = 100D
        Me._resultOuHeat.StdDiversityFactor = 1.00D

        Me._resultOuHeat.DiversityDashValue = 100
        Me._resultOuHeat.FinalDiversityFactor = 1.00D

        If ldd.HeatRated <> 0 Then
            Me._resultOuHeat.CalcSLC = tempH / ldd.HeatRated
        End If
        If Me._resultOuHeat.CalcSLC > 1 Then
            Me._resultOuHeat.FinalSLC = 1
        Else
            Me._resultOuHeat.FinalSLC = Me._resultOuHeat.CalcSLC
        End If


        ' Cleared only after every result is written; the next call can then run.
        Me._isBusy = False
    End Sub

    ''' <summary>
    ''' RAC計算を行います.
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub CalculationRAC()

        '既に計算中の場合は処理を行わない
        If Me._isBusy Then Return
        'システムに属する室外機が１台も登録されていない場合はLC計算取得をスルー
        If Me.TubingSystem.OutdoorUnits.Count = 0 Then Return
        ' These guards match CalculationLC, so both calculations skip the same incomplete systems.
        If Me.TubingSystem.SystemDivision Is Nothing Then Return
        If Me.TubingSystem.IndoorUnits.Count = 0 Then Return
        If Me.TubingSystem.IndoorUnits.First.IsDummy Then Return
        If Me.TubingSystem.IndoorUnits.First.Master(False) Is Nothing Then Return

        '馬力選定に使用する代表室外機の取得.
        Dim typicalOu = Me.TubingSystem.GetTypicalFixedOutdoorUnit
        If typicalOu Is Nothing Then Return

        Dim ldd As LCDetailData = Nothing
        If Not Me.TubingSystem _
               .GetLCDetailData(ldd, Me.TubingSystem.OutdoorUnits.Typical.Master.Key, Me.TubingSystem.IndoorUnits.First.Master(False).Key) Then
            Return
        End If

        Me._isBusy = True

        Dim isCoolOnly As Boolean = False 'システムの機能
        If _ts.UnitType = UnitTypeKeys.CoolOnly Then
            isCoolOnly = True
        End If
        ' Only the side effects of CalcIndoorUnitRAC are relied on; no factor from it enters the
        ' capacities set below.
        CalcIndoorUnitRAC(Me.TubingSystem.OutdoorUnits.Typical, isCoolOnly)

        '各能力の算定
        Dim requiredCooling_ As Decimal = 0
        Dim requiredSensible_ As Decimal = 0
        Dim requiredHeating_ As Decimal = 0

        Dim isGuarded As Boolean = False
        Dim isNextGuarded As Boolean = False


        For Each iu In Me.TubingSystem.IndoorUnits

            ' Capacities here are the rated values from ldd, uncorrected, and are the same for
            ' every indoor unit.
            iu.CapabilityCooling = ldd.CoolRated 'Cooling
            iu.CapabilityHeating = ldd.HeatRated 'Heating
            iu.CapabilitySensible = ldd.SensibleRated 'Sensible

            iu.CorrectedCooling = ldd.CoolRated 'Cooling
            iu.CorrectedHeating = ldd.HeatRated 'Heating
            iu.CorrectedSensible = ldd.SensibleRated 'Sensible

            ' Required loads follow the same first-without-room versus first-with-room rule as in
            ' CalculationLC.
            If iu.Room Is Nothing Then
                If Not isNextGuarded Then
                    requiredCooling_ = iu.RequiredCooling
                    requiredSensible_ = iu.RequiredSensible
                    requiredHeating_ = iu.RequiredHeating
                    isNextGuarded = True
                End If
            Else
                If Not isGuarded Then
                    requiredCooling_ = iu.Room.LoadCooling
                    requiredSensible_ = iu.Room.LoadSensible
                    requiredHeating_ = iu.Room.LoadHeating
                    isGuarded = True
                End If
            End If
        Next

        ' Initialize runs after the indoor loop; only the fields set below differ from their
        ' initialized values.
        Me._resultOuCool.Initialize()
        Me._resultOuHeat.Initialize()

        '倍率
        Me._resultOuCool.SystemSensibleFactor = 1
        '計算結果［冷房室外機RAC定格顕熱Sensible］
        Me._resultOuCool.SystemSensibleCorrect = ldd.SensibleRated
        '計算結果［冷房室外機RAC定格］
        Me._resultOuCool.Corrected = ldd.CoolRated
        '計算結果［暖房室外機RAC定格］
        Me._resultOuHeat.Corrected = ldd.HeatRated


        ' Only cooling and heating required loads are stored; the sensible requirement gathered
        ' above is not written to the results.
        Me._resultOuCool.Required = requiredCooling_
        Me._resultOuHeat.Required = requiredHeating_


        ' The flag is reset only here, so every early return above happens before it is set.
        Me._isBusy = False

    End Sub

#End Region

#End Region

End Class
