' Builds the error-check results for one tubing system and shows them in a C1FlexGrid summary.
' StartErrorCheck clears the system's error list and branches on the system's Text. Ventilator and
' ERV systems run only their remote check. Other systems check indoor and outdoor unit counts and
' run a long fixed chain of checks that fill ErrorLists and _results. TotalErrorCheck folds the
' entries of ErrorLists that belong to this system into the TubingSystem result item.
' RefreshSystemInformation redraws one grid row per visible _results entry and records the first
' set of values through saveDefaultValues.
Option Strict Off
Option Explicit On

Imports System.Linq
Imports C1.Win.C1FlexGrid
Imports MultiLanguageUtility
Imports VALVIRIO.SystemDrawing.Model.TubingSystem
Imports VALVIRIO.MasterData.Models
Imports VALVIRIO.SystemDrawing.Model.GlobalModule

Partial Public Class TubingSystemErrorCheck

#Region "メソッド"

    ''' <summary>
    ''' システム情報の表示(分割画面)
    ''' </summary>
    ''' <param name="grid"></param>
    ''' <remarks></remarks>
    Public Sub RefreshSystemInformation(Optional ByRef grid As C1.Win.C1FlexGrid.C1FlexGrid = Nothing)
        ' Passed as the limit argument to both GetCapacityRatioMax and GetCapacityRankMax when the
        ' capacity ratio and rank range columns are built.
        Const decLimit As Decimal = -99999

        ' A grid passed in is kept in _mainWindowC1Grid, so later calls with no argument redraw
        ' the same grid.
        If grid IsNot Nothing Then
            _mainWindowC1Grid = grid
        End If

        ' With no grid given and none kept from an earlier call there is nothing to draw, and
        ' saveDefaultValues is not reached either.
        If _mainWindowC1Grid Is Nothing Then
            Exit Sub
        End If

        With _mainWindowC1Grid

            ' BeginUpdate and the matching EndUpdate below wrap every row change, so the grid
            ' repaints once instead of once per added row.
            .BeginUpdate()

            .AllowMerging = AllowMergingEnum.Custom
            ' Cutting the row count back to the fixed rows removes every data row from the last
            ' refresh before the rows are rebuilt.
            .Rows.Count = .Rows.Fixed

            'スタイルを設定
            Dim ellipsisStyle = .Styles.Add("Ellipsis")
            ellipsisStyle.Trimming = System.Drawing.StringTrimming.EllipsisCharacter

            ' Runs right after the reset, so only the fixed header rows get the ellipsis style
            ' here; rows added later get their styles in the loop below.
            For i As Integer = 0 To .Rows.Count - 1
                .Rows(i).Style = ellipsisStyle
            Next

            Dim currentrowidx As Integer = 0

            If _results IsNot Nothing Then
                ' isRecheck becomes True only in two-capacity-ratio mode, when both the R1 and the
                ' R2 max items exist and at least one of them is an error. It then marks the
                ' partner rows red even when their own item passed.
                Dim isRecheck As Boolean = False
                If _twoCapacityRatio Then
                    ''- 2割室外機対象
                    Dim kav1 As New SystemCheckList.CheckItem
                    Dim kav2 As New SystemCheckList.CheckItem
                    If _results.GetItemByItemKey(SystemCheckKeys.TotalCapaIuDivR1Max, kav1) AndAlso _results.GetItemByItemKey(SystemCheckKeys.TotalCapaIuDivR2Max, kav2) Then
                        If kav1.IsError OrElse kav2.IsError Then
                            isRecheck = True
                        End If
                    End If
                End If

                For Each pair In _results

                    ' isError is a per-row override that turns the row red whatever
                    ' checkItem.IsError says; only the ratio and rank cases below set it.
                    Dim isError As Boolean = False

                    ' Only entries whose key is at most 10000 become grid rows; larger keys are
                    ' skipped entirely.
                    If pair.Key <= 10000 Then
                        Dim checkItem As SystemCheckList.CheckItem = pair.Value

                        ' Items for which IsHideHWMSystemInformation returns True get no row, so
                        ' row indexes do not follow _results positions.
                        If IsHideHWMSystemInformation(checkItem) = False Then

                            'グリッドの行を１行追加する
                            .Rows.Count += 1
                            currentrowidx = .Rows.Count - 1

                            ' The TubingSystem item is drawn as a header row: blue, or red with a
                            ' cross when in error, with columns 1 and 2 merged into one centred
                            ' mark cell.
                            If checkItem.ItemKey = SystemCheckKeys.TubingSystem Then
                                ' 系統名
                                .Rows(currentrowidx).StyleNew.BackColor = Color.Blue
                                .Rows(currentrowidx).StyleNew.ForeColor = Color.White

                                'エラーマークのスタイル設定
                                Dim CheckMarkRge As C1.Win.C1FlexGrid.CellRange = .GetCellRange(currentrowidx, 1, currentrowidx, 2)
                                CheckMarkRge.StyleNew.TextAlign = TextAlignEnum.CenterCenter

                                ''---System Name
                                If checkItem.IsError Then
                                    .Rows(currentrowidx).StyleNew.BackColor = Color.Red
                                    .Rows(currentrowidx).StyleNew.ForeColor = Color.White
                                    CheckMarkRge.Data = "✘"
                                Else
                                    CheckMarkRge.Data = "✔"
                                End If

                                .MergedRanges.Add(CheckMarkRge)
                                .Item(currentrowidx, 0) = checkItem.ItemText
                            Else
                                Dim rowdata() As Object = Nothing

                                ' A positive UnitType means the value and limit are converted
                                ' through _unitSet; otherwise the raw Value is formatted with the
                                ' item's own DecimalDigits and Unit text.
                                If checkItem.UnitType > 0 Then
                                    If checkItem.ItemKey = SystemCheckKeys.TotalCapacityDensity Then
                                        '以前のロジックをそのまま流用
                                        Dim value_Kgm As String = ""
                                        Dim limit_Kgm As String = ""
                                        ' Metric density keeps three decimals, so 0.3 shows as
                                        ' "0.300". Otherwise both numbers are converted to lb/ft
                                        ' and shown with four decimals.
                                        If _unitSet.IsDensityMetric Then
                                            value_Kgm = checkItem.Value.ToString("0.000")
                                            limit_Kgm = checkItem.Limit.ToString("0.000")
                                        Else
                                            Dim tmp As Decimal
                                            tmp = ConvertValue.DensityKgmeter_to_LbFeet(checkItem.Value)
                                            value_Kgm = tmp.ToString("0.0000")
                                            tmp = ConvertValue.DensityKgmeter_to_LbFeet(checkItem.Limit)
                                            limit_Kgm = tmp.ToString("0.0000")
                                        End If
                                        Dim valueUnitText = _unitSet.LimitDensityUnit

                                        ' In every branch a Limit of zero is shown as "-" rather
                                        ' than as a zero limit.
                                        rowdata = New Object() {checkItem.ItemText, value_Kgm & " " & valueUnitText, If(checkItem.Limit = 0, "-", limit_Kgm & " " & valueUnitText)}
                                    Else
                                        Dim valueText As String = _unitSet.BaseUnitToUnitText(checkItem.UnitType, checkItem.Value, False, False)
                                        Dim limitText As String = _unitSet.BaseUnitToUnitText(checkItem.UnitType, checkItem.Limit, False, False)
                                        Dim unitText As String = _unitSet.GetUnitText(checkItem.UnitType, False)

                                        rowdata = New Object() {checkItem.ItemText, valueText & " " & unitText, If(checkItem.Limit = 0, "-", limitText & " " & unitText)}
                                    End If
                                Else
                                    ' Uses a fixed-point format built from DecimalDigits: with 2
                                    ' digits, a Value of 12.3 becomes "12.30". The limit uses CStr
                                    ' and so keeps its own precision.
                                    rowdata = New Object() {checkItem.ItemText, checkItem.Value.ToString("F" & checkItem.DecimalDigits.ToString) & If(checkItem.Unit = "", "", " " & checkItem.Unit), If(checkItem.Limit = 0, "-", CStr(checkItem.Limit) & If(checkItem.Unit = "", "", " " & checkItem.Unit))}
                                End If


                                Dim LimitMinus As Boolean = False

                                Select Case checkItem.ItemKey
                                    Case SystemCheckKeys.TotalLengthMain,
                                         SystemCheckKeys.TotalLengthSub
                                        ' Total lengths rebuild the row with format "0.#", so 45.0
                                        ' shows as "45" and 45.27 as "45.3".
                                        rowdata = New Object() {checkItem.ItemText, checkItem.Value.ToString("0.#") & If(checkItem.Unit = "", "", " " & checkItem.Unit), If(checkItem.Limit = 0, "-", CStr(checkItem.Limit) & If(checkItem.Unit = "", "", " " & checkItem.Unit))}
                                    Case SystemCheckKeys.CapacityRatioR1,
                                         SystemCheckKeys.TotalCapaIuDivR1Max
                                        ' The limit column is replaced by the capacity ratio range
                                        ' from GetCapacityRatioMin and GetCapacityRatioMax, with
                                        ' the item's unit appended after the upper bound only.
                                        rowdata(2) = _tubingSystem.GetCapacityRatioMin(Nothing, False).ToString() + " - " + _tubingSystem.GetCapacityRatioMax(Nothing, decLimit, False).ToString() & checkItem.Unit
                                        ' 2割室外機再チェック結果(次元の割合でエラーとするか否か)
                                        If checkItem.IsError = False Then
                                            If isRecheck Then
                                                isError = True
                                            End If
                                        End If
                                    ' When the system's outdoor unit master exists, the limit
                                    ' column shows the rank range. rankMin is TotalRankMin unless
                                    ' GetCapacityRatioMin sets PerSetflg, in which case it is
                                    ' converted with GetRankParcent.
                                    Case SystemCheckKeys.TotalCapaIuDivR2Max
                                        Dim outdoorUnit As FixedOutdoorUnit = _tubingSystem.GetSystemOuMaster()
                                        If outdoorUnit IsNot Nothing Then
                                            Dim rankMin As Decimal = outdoorUnit.TotalRankMin
                                            Dim PerSetflg As Boolean = False
                                            Dim ratioMin As Decimal
                                            Dim rankMax As Decimal
                                            ratioMin = _tubingSystem.GetCapacityRatioMin(Nothing, PerSetflg)
                                            If PerSetflg Then
                                                rankMin = outdoorUnit.GetRankParcent(ratioMin, False)
                                            End If
                                            rankMax = _tubingSystem.GetCapacityRankMax(Nothing, decLimit)
                                            rowdata(2) = rankMin.ToString() + " - " + rankMax.ToString()
                                            ' AndAlso binds tighter than OrElse, so the row turns
                                            ' red when the item passed but isRecheck is set, or
                                            ' whenever either rank bound is zero. For example, a
                                            ' rankMin of 0 makes the row red even if the item
                                            ' itself is not in error.
                                            If checkItem.IsError = False AndAlso isRecheck OrElse rankMin = 0 OrElse rankMax = 0 Then
                                                isError = True
                                            End If
                                        End If
                                    Case SystemCheckKeys.TotalIMSIuVolMax, SystemCheckKeys.RoomAirconIuMinQty
                                        ' These two items are only left in error when piping rules
                                        ' are checked and the system has a main tube; in all other
                                        ' cases IsError is cleared before the colouring test.
                                        If _tubingSystem.OwnerCollection.Document.IsPipingRuleChecked Then
                                            If _tubingSystem.MainTube Is Nothing Then
                                                checkItem.IsError = False
                                            End If
                                        Else
                                            checkItem.IsError = False
                                        End If
                                    Case SystemCheckKeys.TotalRelevance, SystemCheckKeys.TotalRelevanceSub
                                        '関連度では２値化のため行の開始色の灰色を無効化
                                        LimitMinus = True
                                    ' Duct type rows show the LimitItem's Limit1 to Limit2 range
                                    ' instead of the single limit, with the unit after the upper
                                    ' bound.
                                    Case SystemCheckKeys.DuctType, SystemCheckKeys.DuctTypeSub
                                        Dim limItem = checkItem.LimitItem
                                        Dim min As Decimal = limItem.Limit1
                                        Dim max As Decimal = limItem.Limit2
                                        rowdata(2) = min.ToString() + " - " + max.ToString() & checkItem.Unit

                                    Case SystemCheckKeys.AddChargeGW
                                        ' The add-charge range replaces the limit column only when
                                        ' both bounds are non-zero; otherwise the single limit or
                                        ' "-" built above stays.
                                        Dim minlimit = New Decimal(checkItem.LowerLimit)
                                        Dim maxlimit = New Decimal(checkItem.UpperLimit)
                                        If minlimit <> 0 AndAlso maxlimit <> 0 Then
                                            rowdata(2) = minlimit.ToString() + " - " + maxlimit.ToString() & checkItem.Unit
                                        End If

                                End Select

                                ' Columns 0 to 2 are always filled from rowdata, which every
                                ' branch above sets to three elements.
                                For r = 0 To 2
                                    .Item(currentrowidx, r) = rowdata(r)
                                Next

                                ' LimitMinus blocks only the item's own IsError. With relevance
                                ' items, isError is never set, so those rows never turn red here.
                                If isError OrElse ((Not LimitMinus) AndAlso checkItem.IsError) Then
                                    .Rows(currentrowidx).StyleNew.BackColor = Color.Red
                                    .Rows(currentrowidx).StyleNew.ForeColor = Color.White
                                End If

                                'エラーマークのスタイル設定
                                Dim CheckMarkRge As C1.Win.C1FlexGrid.CellRange = .GetCellRange(currentrowidx, 1, currentrowidx, 2)
                                ' Unlike the header row, this range is only right-aligned and
                                ' never added to MergedRanges.
                                CheckMarkRge.StyleNew.TextAlign = TextAlignEnum.RightCenter
                            End If

                        End If
                    End If
                Next
            End If

            ' Row heights are recomputed once all rows exist, so rows whose text wraps get enough
            ' height.
            .AutoSizeRows()

            .EndUpdate()

        End With


        'デフォルト値の保存
        saveDefaultValues()

    End Sub

    ''' <summary>
    ''' システム情報の格納データデフォルト値の保存
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub saveDefaultValues()

        ' Defaults are captured only once: after _savedValues holds anything, or if _results was
        ' still empty on the first call, later refreshes leave it alone.
        If _savedValues.Count <= 0 Then
            If _results.Count > 0 Then
                'デフォルト値を保存
                For Each item In _results.Values
                    ' Each result's Value is stored under its ItemKey, so this snapshot reflects
                    ' whatever values _results held at the first refresh that had results.
                    _savedValues.Add(item.ItemKey, item.Value)
                Next
            End If
        End If

    End Sub

    ''' <summary>
    ''' システムエラーチェック結果の指定システムキーに対し、リミットオーバーライド結果を反映する
    ''' </summary>
    ''' <param name="itemKey"></param>
    ''' <remarks></remarks>
    Private Sub RecheckByOverrideLimit(ByRef target As SystemCheckList.CheckItem, itemKey As SystemCheckKeys)
        Dim row As LimitOverride

        ' Only an override row with at least one non-Nothing bound changes the item; otherwise
        ' target and _results are left as they are.
        row = _tubingSystem.LimitOverrides.Find(itemKey)

        If row IsNot Nothing AndAlso (row.LowerLimit IsNot Nothing OrElse row.UpperLimit IsNot Nothing) Then
            Dim limit As Decimal

            If row.LowerLimit IsNot Nothing Then
                ' The lower bound wins only when the value is already below it. For example, with
                ' bounds 10 and 50, a Value of 8 sets Limit 10 and IsGreater, and 8 < 10 then
                ' gives an error.
                If target.Value < CType(row.LowerLimit, Decimal) Then
                    target.Limit = CType(row.LowerLimit, Decimal)
                    target.IsGreater = True
                    GoTo CheckValue
                End If
            End If
            ' Otherwise the upper bound becomes the limit. With the same bounds and Value 30,
            ' Limit is 50, and 30 > 50 is False, so there is no error. With no upper bound the
            ' method leaves without re-evaluating.
            If row.UpperLimit IsNot Nothing Then
                target.Limit = CType(row.UpperLimit, Decimal)
                target.IsGreater = False
            Else
                Exit Sub
            End If

CheckValue:
            limit = target.Limit
            ' For minus-limit items the stored limit is negated and compared as a floor, so Limit
            ' 5 means an error when Value is below -5.
            If target.IsLimitMinus Then
                limit = limit * -1
                target.IsError = target.Value < limit
            Else
                If target.IsGreater Then
                    'より大きくなければエラー
                    target.IsError = (target.Value < limit)
                Else
                    target.IsError = (target.Value > limit)
                End If
            End If

            ' The changed item is written back into _results under its LimitItem.Order key only
            ' when that key is already present; no new entry is added.
            If _results.ContainsKey(target.LimitItem.Order) Then
                _results(target.LimitItem.Order) = target
            End If
        End If
    End Sub

    ''' <summary>
    ''' システムエラーチェック開始
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub StartErrorCheck()
        Dim isOuEmpty As Boolean

        '現状のエラーリストをクリア
        _tubingSystem.ErrorLists.Clear()

        ' The controller check is skipped in simple mode; every other check below still runs.
        If RootConstants.IsSimpleMode = False Then
            ErrorCheck_NoController()
        End If

        ' "Central Controls" holds no system division: its controllers are checked through
        ' CentralControl.ErrorCheckCentralControls. Ventilators and ERV run only their remote
        ' check and return.
        Select Case _tubingSystem.Text
            ' These three named systems return before the unit-count checks and before the shared
            ' chain of checks at the end.
            Case "Central Controls"
                Return
            Case "Ventilators"
                Errorcheck_VentilatorRemote()
                Return
            Case "ERV"
                Errorcheck_ERVRemote()
                Return
            Case Else
                ' A system with no SystemDivision gets no checks at all beyond the cleared error
                ' list.
                If _tubingSystem.SystemDivision Is Nothing Then Return

                isOuEmpty = _tubingSystem.OutdoorUnits.Count = 0
                ' Large PAC systems judge emptiness by the System1 unit list instead of
                ' OutdoorUnits.
                If _tubingSystem.isLargePAC Then
                    isOuEmpty = _tubingSystem.LargePACUnits(LargePACSysPos.System1).Units.Count = 0
                End If

                ' With no outdoor or indoor units but some tubes, only the tube and riser checks
                ' run. With no tubes as well, control falls through to the zero-indoor-unit check
                ' and the full chain.
                If isOuEmpty OrElse _tubingSystem.IndoorUnits.Count = 0 Then
                    'ER-7でリモコンのみ配置可とする
                    If _tubingSystem.Tubes.Count > 0 Then
                        '配管のエラーをチェックする
                        Errorcheck_Tube()
                        Errorcheck_Riser()
                        Return
                    End If
                Else

                    ' The minimum control-board count starts from the master's MinIndoorunits and
                    ' is then adjusted in order, each later rule overwriting the earlier ones.
                    If _tubingSystem.OutdoorUnits.Count > 0 AndAlso _tubingSystem.IndoorUnits.Count > 0 Then
                        Dim minimumValue As Integer = 0
                        Dim ouMaster = _tubingSystem.GetSystemOuMaster()
                        If ouMaster IsNot Nothing Then
                            minimumValue = ouMaster.MinIndoorunits
                        End If

                        Dim optionCheck As Boolean = False

                        ' #38093 1IU最小台数補正
                        If _tubingSystem.OutdoorUnits.Count > 0 AndAlso _tubingSystem.IndoorUnits.Count = 1 Then
                            If ouMaster IsNot Nothing AndAlso ouMaster.Allow1to1IuDivisionKeys.Any() Then
                                Dim masterDivision = _tubingSystem.IndoorUnits.First.MasterDivision.Key
                                If ouMaster.Allow1to1IuDivisionKeys.Contains(masterDivision) Then
                                    minimumValue = 1
                                End If
                            End If
                            If _tubingSystem.GetSingleConnectSystemCheckKey(optionCheck) <> 0 Then
                                minimumValue = 1
                            End If
                        End If

                        ' A lower-limit override for the control-board count replaces the computed
                        ' minimum. For example, a master minimum of 2 with an override of 3
                        ' becomes 3.
                        Dim countOverride As LimitOverride = _tubingSystem.LimitOverrides.Find(SystemCheckKeys.ControlBoardCount)
                        If countOverride IsNot Nothing Then
                            If countOverride.LowerLimit IsNot Nothing Then
                                minimumValue = Convert.ToInt32(countOverride.LowerLimit.Value)
                            End If
                        End If
                        ' The all-fresh rules, the DX-kit rule and the mixed TCTC DX interface
                        ' rule then force the minimum to 0, even after an override. A zero minimum
                        ' skips the board count check entirely.
                        If Not optionCheck Then
                            If _tubingSystem.isUtypeAllFresh() OrElse _tubingSystem.isAPtypeAllFresh() Then
                                minimumValue = 0
                            End If

                        End If
                        If _tubingSystem.isUtypeDxKit0to10() Then
                            minimumValue = 0
                        End If
                        If SelectableDxRegion AndAlso _tubingSystem.IsMixedTCTCDxInterFace Then
                            minimumValue = 0
                        End If
                        If minimumValue > 0 Then
                            Dim boardCount As Integer = _tubingSystem.ControlBoardCount(False)
                            '#53942
                            Dim CountResult = New SystemCheckList.CheckItem
                            ' When the ControlBoardCount result item exists, it receives the
                            ' minimum as Limit and the real board count as Value, and is written
                            ' back under its order key whether or not it fails.
                            Dim itemExist = _results.GetItemByItemKey(SystemCheckKeys.ControlBoardCount, CountResult)
                            If itemExist Then
                                CountResult.Limit = minimumValue
                                CountResult.Value = boardCount
                            End If

                            ' Too few control boards adds one critical system error with no unit
                            ' attached and marks the result item as a greater-than check in error.
                            If boardCount < minimumValue Then
                                _descStr = _langUty.GetString("D0063M0242")
                                _advStr = _langUty.GetString("D0063M0243")
                                With _tubingSystem.ErrorLists.Add(ErrorListTypeKeys.SystemError, _descStr, ErrorLevelKeys.Critical, Nothing)
                                    .SubMessage = _advStr
                                End With
                                If itemExist Then
                                    CountResult.IsError = True
                                    CountResult.IsGreater = True
                                End If
                            End If
                            If itemExist Then
                                _results(CountResult.LimitItem.Order) = CountResult
                            End If
                        End If
                    End If

                End If
                'IU接続台数=0台
                If _tubingSystem.isLargePAC = False Then
                    ' Checked for every system that is not large PAC and reaches this point,
                    ' including ones whose unit counts were zero and had no tubes.
                    Dim zeroIu As Boolean = False
                    Dim emptyIu As IndoorUnit = Nothing
                    ' With no tubes the error is raised with no unit attached; otherwise the first
                    ' indoor unit with no InItems is attached, and only one error is added however
                    ' many such units exist.
                    If _tubingSystem.Tubes.Count = 0 Then
                        'チューブ数0の場合、3価の検出を行わない
                        zeroIu = True
                    ElseIf _tubingSystem.IndoorUnits.Count > 0 Then
                        For Each iu In _tubingSystem.IndoorUnits
                            If iu.InItems.Count = 0 Then
                                emptyIu = iu
                                zeroIu = True
                                Exit For
                            End If
                        Next
                    End If
                    If zeroIu Then
                        '室内機0台
                        _descStr = _langUty.GetString("D0063M0030")
                        _advStr = _langUty.GetString("D0063M0031")
                        With _tubingSystem.ErrorLists.Add(ErrorListTypeKeys.SystemError, _descStr, ErrorLevelKeys.Critical, emptyIu)
                            .SubMessage = _advStr
                        End With
                    End If
                End If

        End Select

        ' The shared check chain runs for every system that reaches this point, in this fixed
        ' order, each check adding to ErrorLists or _results.
        Errorcheck_Tube()
        'チューブ
        WarningChk_FarthestLength()
        'チューブ長
        Errorcheck_Riser()
        'リザー
        Errorcheck_Temp()
        '温度
        Errorcheck_Iu()
        '室内機
        Errorcheck_Ou()
        '室外機
        Errorcheck_RoomLoad()
        '負荷計算
        Errorcheck_SHRMe_FS()
        '顕熱負荷
        Errorcheck_MixedFreshAir()
        '外調同時運転
        Errorcheck_MixedDxTA()
        'Dx外調同時運転
        If ErrChk_HWMonCoolingOnly() Then
            ' These five checks run only when ErrChk_HWMonCoolingOnly returns True.
            ErrorCheck_MixedHotWaterModule()
            'モジュール混在
            Errorcheck_MixedA2AwithDx()
            Errorcheck_HWM_ConfrictIuTypes()
            Errorcheck_RSV_UnconnectableOutdoorunit_SMMSe()
            Errorcheck_HWM_ConfrictIuTypes_SMMSe()
        End If
        ErrorCheck_SpecificUnitCombinations()
        '異機種接続
        Errorcheck_IuRemote()
        '遠隔操作スイッチ・外部入力のリモコンタイプチェック(ASD除く)
        Errorcheck_IuRemote_Special()
        'IU状態信号(ASD用)のリモコンタイプチェック
        CheckNotHeaderRemocon()
        'リモコン不足(ヘッダーユニット以外でのリモコン設置)
        ErrorCheck_Branches()
        '分岐流入
        ErrorCheck_FlexAir()
        'フレックス給気
        ErrorCheck_FlexZoneIU()
        'Zone種別
        ErrorCheck_LC()
        'L/C機器
        ErrorCheck_IMS_TubeConnectPort()
        'IMS
        ErrorCheck_IuMaxCapa()
        'IU組み合わせ最大容量
        Errorcheck_OuPowerWire()
        '室外機-室外機の電気配線
        ErrorCheck_PipeDiameterErrorCheck()
        ' Runs right after the pipe diameter check, ahead of the Carrier ME main pipe check.
        ErrorCheck_SmartCasseteCount()
        '冷媒配管
        ErrorCheck_MainPipe_forCarrierME()

        '制御配線エラーチェック
        ErrorChk_ControlWiring()

        '電源配線エラーチェック
        ErrorChk_PowerWiring()

        ' The large fresh air, shutoff valve, R32 VRF, Teva value, outdoor correction and renewal
        ' pipe checks run in this order after the wiring checks.
        ErrorCheck_LargeFreshAir()

        ErrorCheck_ShutoffValve()

        ErrorCheck_R32VRF()

        ErrorCheck_TevaValue()

        CheckOutdoorCorrect()

        ErrorCheck_RenewalPipe()

        'メインウィンドウのシステム情報の更新
        DisplaySystemInformation()

        ' Runs after DisplaySystemInformation, so it is the only check in this method that follows
        ' that call.
        ErrorCheck_JapanMini()

    End Sub

    Public Sub TotalErrorCheck()
        ' With an empty error list the TubingSystem result item is simply reset to no error and no
        ' margin flag.
        If _tubingSystem.ErrorLists.Count > 0 Then
            Dim errorCheck = False
            Dim level As Boolean = False
            ' Entries whose message equals this localized check-mark text are not counted as
            ' errors.
            Dim CHECKMark_stirng As String = _langUty.GetString("D0063M0156")  '✔

            For Each error1 As ErrorListItem In _tubingSystem.ErrorLists
                ' Only Critical or Alert entries owned by this tubing system count. PipeZero
                ' entries are also ignored while piping rules are not checked.
                If error1.TubingSystem Is _tubingSystem Then
                    If error1.ErrorLevel = ErrorLevelKeys.Critical OrElse error1.ErrorLevel = ErrorLevelKeys.Alert Then
                        If error1.ErrorTypeKey = ErrorListTypeKeys.PipeZero AndAlso _tubingSystem.OwnerCollection.Document.IsPipingRuleChecked = False Then
                            'Do Nothing
                        Else
                            If error1.ErrorMessage <> CHECKMark_stirng Then
                                errorCheck = True
                                ' level records that at least one counted entry is a real error
                                ' rather than one within margin.
                                If Not error1.IsNotErrorWithMargin Then
                                    level = True
                                End If
                            End If
                        End If
                    End If
                End If
            Next
            Dim rsult = New SystemCheckList.CheckItem
            ' The aggregate goes into the TubingSystem result item. If every counted entry is
            ' within margin, the item is an error flagged IsNotErrorWithMargin; with no counted
            ' entries both flags are cleared.
            If _results.GetItemByItemKey(SystemCheckKeys.TubingSystem, rsult) Then
                If errorCheck Then
                    rsult.IsError = True
                    If Not level Then
                        rsult.IsNotErrorWithMargin = True
                    End If
                Else
                    rsult.IsError = False
                    rsult.IsNotErrorWithMargin = False
                End If
                ' The item is stored back into _results under its LimitItem.Order key so the grid
                ' header row reflects the aggregate.
                _results(rsult.LimitItem.Order) = rsult
            End If
        Else
            Dim rsult = New SystemCheckList.CheckItem
            If _results.GetItemByItemKey(SystemCheckKeys.TubingSystem, rsult) Then
                rsult.IsError = False
                rsult.IsNotErrorWithMargin = False
                _results(rsult.LimitItem.Order) = rsult
            End If
        End If

    End Sub

#End Region

End Class
