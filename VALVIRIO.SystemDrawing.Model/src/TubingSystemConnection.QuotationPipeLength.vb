' Turns quotation pipe lengths stored on the tubing system into lengths on its tubes, and copies
' pending design values from an indoor unit onto its connecting tube. SetQuotationPipeLength
' splits a positive automatic farthest length across tubes by fixed ratios, chosen by LC type,
' 3-way division, UseFsUnit and piping pattern. When that length is not positive, it writes the
' three manual lengths instead, according to each tube's role. It then shifts the main tube so the
' farthest indoor-unit real length matches the automatic length, and caps each PMV-connected
' unit's PMV-to-unit length by a fixed limit. Last, it clears the four inputs unless the user is
' quotation-only. SetDesignPipeLength applies each positive ForDesign value once and then resets
' it to zero.
Imports JalreRo.ST.SystemDrawing.Model
Imports Belnedex.CadDrawing
Imports Belnedex.DrawingObjects
Imports JalreRo.ST.Common

Partial Public Class TubingSystemConnection

#Region "読込処理追加 2025/11/06"
    ''' <summary>
    ''' Reads the four stored inputs into locals up front, so every branch below works from these
    ''' copies, and clearing the stored values at the end does not affect this call. Tube roles come
    ''' from IsMainTube and from the type of each tube's first out item.
    ''' </summary>
    Public Sub SetQuotationPipeLength()
        Dim qLen As Decimal = _tubingSystem.AutomaticFarthestPipeLength
        Dim manualLen_MainPipe As Decimal = _tubingSystem.ManualMainPipeLength
        Dim manualLen_BranchngPipe As Decimal = _tubingSystem.ManualBranchngPipeLength
        Dim manualLen_InOutPipe As Decimal = _tubingSystem.ManualIndoorUnitConnectPipeLength

        ' When all four inputs are zero, nothing is changed. Because ordinary users have the
        ' inputs reset to zero at the end, a repeated call is then a no-op.
        If qLen <> 0 OrElse
            manualLen_MainPipe <> 0 OrElse
            manualLen_BranchngPipe <> 0 OrElse
            manualLen_InOutPipe <> 0 Then

            Dim ubRealLength As Decimal
            Dim ubToPmvLimit As Decimal

            '自動計算が入っている場合
            If qLen > 0 Then
                '自動計算が入っている場合
                '各配管長を設定する
                If _tubingSystem.IsLC Then
                    Dim minLen As Integer = 5
                    Dim mainPipeLen As Decimal = 0
                    Dim branchPipeLen As Decimal = 0

                    ' Only the part of qLen above 5 is shared out; tubes feeding an indoor unit
                    ' take minLen. Example: qLen 20.37 with SplitDoubleTwin leaves 15.37, giving
                    ' main 12.30 (15.37 × 0.8 = 12.296, rounded) and branch 3.07. Other LC types
                    ' put the whole 15.37 on the main tube and leave branch at 0.
                    If qLen > minLen Then
                        '総配管長が5mより大きい場合は各配管を自動設定
                        If _tubingSystem.LcType = LCType.SplitDoubleTwin Then
                            '主管に8 : 支管に2で反映
                            Dim remainLen = CType(qLen - minLen, Decimal)
                            mainPipeLen = CType(Math.Round(CType(remainLen, Double) * 0.8, 2, MidpointRounding.AwayFromZero), Decimal)
                            branchPipeLen = CType(remainLen - mainPipeLen, Decimal)
                        Else
                            '全体長で全長を設定
                            mainPipeLen = CType(qLen - minLen, Decimal)
                        End If
                        ' Checks that main, branch and minLen add back to qLen. Any surplus is
                        ' taken off the main tube, never below zero, and any shortfall is added to
                        ' it.
                        Dim calqLen As Decimal = CType(mainPipeLen + branchPipeLen + minLen, Decimal)

                        If calqLen > qLen Then
                            mainPipeLen -= CType(calqLen - qLen, Decimal)
                            If mainPipeLen < 0 Then mainPipeLen = 0
                        ElseIf calqLen < qLen Then
                            mainPipeLen += CType(qLen - calqLen, Decimal)
                        End If
                    Else
                        ' At or below 5, indoor-unit tubes get qLen converted to Integer (nearest
                        ' whole number, halves to even, so 3.5 and 4.5 both become 4). Main and
                        ' other tubes get 0.
                        minLen = CType(qLen, Integer)
                    End If
                    ' A non-main tube whose first out item is of type 室内機 gets minLen. Every other
                    ' non-main tube, including one with no out items, gets branchPipeLen.
                    For Each tb As Tube In _tubingSystem.Tubes
                        If tb.IsMainTube Then
                            tb.Length = mainPipeLen
                        Else
                            If tb.OutItems.Count > 0 AndAlso GetObjectType(tb.OutItems(0)) = ObjectTypeKeys.室内機 Then
                                tb.Length = CType(minLen, Decimal)
                            Else
                                tb.Length = branchPipeLen
                            End If
                        End If
                    Next

                Else
                    ' Non-LC systems start from fixed fractions of qLen, each rounded to 2
                    ' decimals away from zero. For qLen 50 these are main 20, branch 2.50,
                    ' accessory 1.50 and indoor-unit root 5, which leaves remianLen 27.50 for the
                    ' branching tubes.
                    Dim mainPipeLen As Decimal = CType(Math.Round(CType(qLen, Double) * 0.4, 2, MidpointRounding.AwayFromZero), Decimal) '主管実長
                    Dim branchPipeLen As Decimal = CType(Math.Round(CType(qLen, Double) * 0.05, 2, MidpointRounding.AwayFromZero), Decimal) '枝管実長
                    Dim asseccoramlen As Decimal = CType(Math.Round(CType(qLen, Double) * 0.03, 2, MidpointRounding.AwayFromZero), Decimal) 'アクセサリー配管実長
                    Dim indoorUnitPipeLen As Decimal = CType(Math.Round(CType(qLen, Double) * 0.1, 2, MidpointRounding.AwayFromZero), Decimal) '室内機根元枝管管実長
                    Dim remianLen As Decimal = qLen - (mainPipeLen + branchPipeLen)

                    ' 3-way systems branch further on UseFsUnit and PipingPattern. A pattern other
                    ' than Above or Branch writes no tube here.
                    If _tubingSystem.SystemDivision.Is3way Then
                        Dim tmp As Decimal
                        If _tubingSystem.UseFsUnit = UseFsUnitState.ユニットを使用する Then
                            ' With the unit in use, the main tube takes half of qLen and the root
                            ' length replaces the branch share in the remainder: qLen 50 gives
                            ' main 25, root 5 and remianLen 20.
                            mainPipeLen = CType(Math.Round(CType(qLen, Double) * 0.5, 2, MidpointRounding.AwayFromZero), Decimal)
                            remianLen = qLen - (mainPipeLen + indoorUnitPipeLen)

                            If _tubingSystem.PipingPattern = PipingPattern.Above Then
                                '枝分岐管を検索
                                Dim topBranch As New List(Of Tube)
                                Dim solenoidValve As New List(Of Tube)
                                ' Main and 室内機 tubes are written at once. Tubes feeding 電磁弁 or 分岐菅
                                ' are collected, so the remainder can be divided once their counts
                                ' are known.
                                For Each tb As Tube In _tubingSystem.Tubes
                                    If tb.IsMainTube Then
                                        tb.Length = mainPipeLen
                                    Else
                                        If tb.OutItems.Count > 0 Then
                                            ' A tube with no out items, or with an out item of any
                                            ' other type, keeps whatever length it already had.
                                            Select Case GetObjectType(tb.OutItems(0))
                                                Case ObjectTypeKeys.室内機
                                                    tb.Length = indoorUnitPipeLen
                                                Case ObjectTypeKeys.電磁弁
                                                    solenoidValve.Add(tb)
                                                Case ObjectTypeKeys.分岐菅
                                                    topBranch.Add(tb)
                                                Case Else

                                            End Select
                                        End If
                                    End If
                                Next

                                If topBranch.Any Then
                                    ' The divisor is one more than the number of 分岐菅 tubes. The
                                    ' 電磁弁 share is 30% of the remainder, divided by one less than
                                    ' the number of 電磁弁 tubes. Example: remianLen 20, 2 分岐菅 tubes
                                    ' and 4 電磁弁 tubes give topBranchLen 6.67, solenoidValveLen 6
                                    ' and 2.00 each.
                                    Dim branchCount As Integer = topBranch.Count + 1
                                    Dim solenoidValveCount As Integer = solenoidValve.Count - 1
                                    Dim solenoidValveLen As Decimal = CType(CType(remianLen, Double) * 0.3, Decimal)
                                    Dim topBranchLen As Decimal = Math.Round(remianLen / branchCount, 2, MidpointRounding.AwayFromZero)
                                    Dim solenoidValveEachLen As Decimal = 0
                                    ' With exactly one 電磁弁 tube the count is zero, so the division
                                    ' is skipped, and that single tube, being the last, gets
                                    ' topBranchLen.
                                    If solenoidValveCount <> 0 Then
                                        solenoidValveEachLen = Math.Round(solenoidValveLen / solenoidValveCount, 2, MidpointRounding.AwayFromZero)
                                    End If
                                    For Each tb In topBranch
                                        tb.Length = topBranchLen
                                    Next
                                    For Each tb In solenoidValve
                                        ' Only the last collected 電磁弁 tube, in Tubes order, gets
                                        ' the 分岐菅 share; the others get the per-valve share.
                                        If tb Is solenoidValve.Last Then
                                            tb.Length = topBranchLen
                                        Else
                                            tb.Length = solenoidValveEachLen
                                        End If
                                    Next

                                ElseIf solenoidValve.Any Then
                                    ' Without 分岐菅 tubes, the whole remainder is split evenly over
                                    ' the 電磁弁 tubes; for example, 20 over 3 tubes gives 6.67 each.
                                    Dim solenoidValveTopBranchLen As Decimal = Math.Round(remianLen / solenoidValve.Count, 2, MidpointRounding.AwayFromZero)
                                    For Each tb In solenoidValve
                                        tb.Length = solenoidValveTopBranchLen
                                    Next
                                ElseIf _tubingSystem.MainTube IsNot Nothing Then
                                    ' With neither kind of tube, the main tube takes everything
                                    ' except the root length, e.g. 50 − 5 = 45, overriding the 25
                                    ' written in the loop.
                                    _tubingSystem.MainTube.Length = qLen - indoorUnitPipeLen
                                End If
                            ElseIf _tubingSystem.PipingPattern = PipingPattern.Branch Then
                                '枝分岐管を検索
                                Dim topBranchCount As Integer = 0
                                If _tubingSystem.MainTube IsNot Nothing Then
                                    ' The largest count returned by GetTopConnectedTubes over all
                                    ' indoor units sets the divisor. It stays 0 when there is no
                                    ' main tube or no indoor unit.
                                    For Each iu As IndoorUnit In _tubingSystem.IndoorUnits
                                        Dim branchCount As Integer = GetTopConnectedTubes(iu, _tubingSystem.MainTube, Nothing).Count

                                        topBranchCount = Math.Max(topBranchCount, branchCount)
                                    Next
                                End If
                                ' The remainder is divided by that count minus one, but never by
                                ' less than 1. A count of 4 gives remianLen / 3; counts of 0, 1 or
                                ' 2 give the whole remainder to each 分岐菅 and 電磁弁 tube.
                                Dim topBranchLen As Decimal = Math.Round(remianLen / Math.Max(topBranchCount - 1, 1), 2, MidpointRounding.AwayFromZero)
                                For Each tb As Tube In _tubingSystem.Tubes
                                    If tb.IsMainTube Then
                                        tb.Length = mainPipeLen

                                    Else
                                        If tb.OutItems.Count > 0 Then
                                            Select Case GetObjectType(tb.OutItems(0))
                                                Case ObjectTypeKeys.室内機
                                                    tb.Length = indoorUnitPipeLen
                                                Case ObjectTypeKeys.分岐菅
                                                    tb.Length = topBranchLen

                                                Case ObjectTypeKeys.電磁弁
                                                    tb.Length = topBranchLen

                                                Case Else

                                            End Select
                                        End If
                                    End If
                                Next

                            End If
                        Else
                            ' Without the unit, the accessory share comes out of the remainder
                            ' first (e.g. 27.50 − 1.50 = 26.00), and tubes feeding a FlowSelector
                            ' get that accessory share.
                            remianLen -= asseccoramlen
                            If _tubingSystem.PipingPattern = PipingPattern.Above Then
                                '枝管を作成
                                Dim branchTubes As New List(Of Tube)
                                ' Here TypeOf checks the out item's runtime type instead of using
                                ' GetObjectType. Every tube that is not main and does not feed an
                                ' IndoorUnit or FlowSelector shares the remainder, including tubes
                                ' with no out items.
                                For Each tb As Tube In _tubingSystem.Tubes
                                    If tb.IsMainTube Then
                                        tb.Length = mainPipeLen
                                    ElseIf tb.OutItems.Count > 0 AndAlso TypeOf (tb.OutItems(0)) Is IndoorUnit Then
                                        tb.Length = branchPipeLen
                                    ElseIf tb.OutItems.Count > 0 AndAlso TypeOf (tb.OutItems(0)) Is FlowSelector Then
                                        tb.Length = asseccoramlen
                                    Else
                                        branchTubes.Add(tb)
                                    End If
                                Next
                                ' The rounded share replaces remianLen itself; for example, 26
                                ' over 3 tubes gives 8.67 each. With no such tubes, remianLen is
                                ' left unused.
                                If branchTubes.Count > 0 Then
                                    '残りの長さを枝分岐管と合流管で均等割り
                                    remianLen = Math.Round(remianLen / branchTubes.Count, 2, MidpointRounding.AwayFromZero)
                                End If
                                For Each tb In branchTubes
                                    tb.Length = remianLen
                                Next

                            ElseIf _tubingSystem.PipingPattern = PipingPattern.Branch Then
                                Dim findBranchCount As Integer = 0
                                If _tubingSystem.MainTube IsNot Nothing Then
                                    For Each iu As IndoorUnit In _tubingSystem.IndoorUnits
                                        Dim branchCount As Integer = GetTopConnectedTubes(iu, _tubingSystem.MainTube, Nothing).Count

                                        findBranchCount = Math.Max(findBranchCount, branchCount)
                                    Next
                                End If
                                ' This branch subtracts two from the largest count instead of one,
                                ' still floored at 1. A count of 5 gives 26 / 3 = 8.67 per 分岐菅
                                ' tube, while 電磁弁 tubes get the accessory share.
                                tmp = Math.Round(remianLen / Math.Max(findBranchCount - 2, 1), 2, MidpointRounding.AwayFromZero)
                                For Each tb As Tube In _tubingSystem.Tubes
                                    If tb.IsMainTube Then
                                        tb.Length = mainPipeLen
                                    ElseIf tb.OutItems.Count > 0 Then
                                        Select Case GetObjectType(tb.OutItems(0))
                                            Case ObjectTypeKeys.室内機
                                                tb.Length = branchPipeLen
                                            Case ObjectTypeKeys.電磁弁
                                                tb.Length = asseccoramlen
                                            Case ObjectTypeKeys.分岐菅
                                                tb.Length = tmp

                                            Case Else

                                        End Select
                                    End If
                                Next
                            End If
                        End If
                    Else
                        ' Non-3-way systems use the same Above split without the accessory
                        ' deduction; for example, remianLen 27.50 over 2 collected tubes gives
                        ' 13.75 each.
                        If _tubingSystem.PipingPattern = PipingPattern.Above Then
                            '枝管を作成
                            Dim branchTubes As New List(Of Tube)
                            For Each tb As Tube In _tubingSystem.Tubes
                                If tb.IsMainTube Then
                                    tb.Length = mainPipeLen
                                ElseIf tb.OutItems.Count > 0 AndAlso TypeOf (tb.OutItems(0)) Is IndoorUnit Then
                                    tb.Length = branchPipeLen
                                Else
                                    branchTubes.Add(tb)
                                End If
                            Next
                            If branchTubes.Count > 0 Then
                                '残りの長さを枝分岐管と合流管で均等割り
                                remianLen = Math.Round(remianLen / branchTubes.Count, 2, MidpointRounding.AwayFromZero)
                            End If
                            For Each tb In branchTubes
                                tb.Length = remianLen
                            Next

                        ElseIf _tubingSystem.PipingPattern = PipingPattern.Branch Then
                            Dim findBranchCount As Integer = 0
                            If _tubingSystem.MainTube IsNot Nothing Then
                                For Each iu As IndoorUnit In _tubingSystem.IndoorUnits
                                    Dim branchCount As Integer = GetTopConnectedTubes(iu, _tubingSystem.MainTube, Nothing).Count

                                    findBranchCount = Math.Max(findBranchCount, branchCount)
                                Next
                            End If
                            ' Same divisor rule as the 3-way unit case: largest count minus one,
                            ' at least 1. A count of 3 gives 27.50 / 2 = 13.75 per 分岐菅 tube.
                            Dim topBranchLen As Decimal = Math.Round(remianLen / Math.Max(findBranchCount - 1, 1), 2, MidpointRounding.AwayFromZero)
                            For Each tb As Tube In _tubingSystem.Tubes
                                If tb.IsMainTube Then
                                    tb.Length = mainPipeLen
                                ElseIf tb.OutItems.Count > 0 Then
                                    Select Case GetObjectType(tb.OutItems(0))
                                        Case ObjectTypeKeys.室内機
                                            tb.Length = branchPipeLen
                                        Case ObjectTypeKeys.電磁弁
                                            tb.Length = asseccoramlen
                                        Case ObjectTypeKeys.分岐菅
                                            tb.Length = topBranchLen
                                    End Select
                                End If
                            Next

                        End If
                    End If
                End If

            Else '自動計算が入っていない場合
                ' Manual lengths are used only when qLen is zero or negative. Each branch writes
                ' them by role, without scaling, except the halving below.
                If _tubingSystem.SystemDivision.Is3way Then
                    If _tubingSystem.UseFsUnit = UseFsUnitState.ユニットを使用する Then
                        '潜熱設計 3管 三方
                        '各配管長を設定する
                        For Each tb As Tube In _tubingSystem.Tubes
                            If tb.IsMainTube Then
                                tb.Length = manualLen_MainPipe
                            Else
                                If tb.OutItems.Count > 0 AndAlso TypeOf (tb.OutItems(0)) Is IndoorUnit Then
                                    tb.Length = manualLen_InOutPipe
                                Else
                                    tb.Length = manualLen_BranchngPipe
                                End If
                            End If
                        Next
                    Else
                        '顕熱設計 3管 三方
                        '各配管長を設定する
                        For Each tb As Tube In _tubingSystem.Tubes
                            If tb.IsMainTube Then
                                tb.Length = manualLen_MainPipe
                            Else
                                If tb.OutItems.Count > 0 AndAlso TypeOf (tb.OutItems(0)) Is IndoorUnit Then
                                    ' Without the unit, the indoor-unit connection length is
                                    ' halved for both the tube into the IndoorUnit and the tube
                                    ' into the FlowSelector. For example, 7.25 gives 3.63 each,
                                    ' rounding away from zero.
                                    tb.Length = Math.Round(manualLen_InOutPipe / 2D, 2, MidpointRounding.AwayFromZero)
                                ElseIf tb.OutItems.Count > 0 AndAlso TypeOf (tb.OutItems(0)) Is FlowSelector Then
                                    tb.Length = Math.Round(manualLen_InOutPipe / 2D, 2, MidpointRounding.AwayFromZero)
                                Else
                                    tb.Length = manualLen_BranchngPipe
                                End If
                            End If
                        Next
                    End If

                ElseIf _tubingSystem.IsCustom Then
                    '特殊配管
                    Dim socMidItems = From tb In _tubingSystem.Tubes
                                      Where tb.InItems.Count > 0 AndAlso tb.OutItems.Count > 0
                    ' Only tubes with both an in item and an out item are taken, so the queries
                    ' below can index InItems(0) and OutItems(0) without a count check.
                    Dim socMidTube As New List(Of Tube)(socMidItems) '全部対象にする
                    ' The groups are applied in the order main, branching, indoor-unit, and a tube
                    ' already written is skipped by later groups. So a tube that matches more than
                    ' one group keeps the first group's length.
                    Dim alreadyTubes As New List(Of Tube) '設定済み
                    '配管長を設定する
                    Dim ouMidItems = From tb In socMidTube
                               Where GetObjectType(tb.InItems(0)) = ObjectTypeKeys.室外機 OrElse
                                            GetObjectType(tb.InItems(0)) = ObjectTypeKeys.分岐菅 AndAlso
                                            DirectCast(tb.InItems(0), Branch).IsOuConnect
                    ' In the query above, AndAlso binds tighter than OrElse. A tube therefore
                    ' qualifies if its in item is a 室外機, or if it is a 分岐菅 whose Branch has
                    ' IsOuConnect set.
                    Dim inMidItems = From tb In socMidTube
                               Where GetObjectType(tb.InItems(0)) = ObjectTypeKeys.分岐菅 AndAlso
                                     GetObjectType(tb.OutItems(0)) = ObjectTypeKeys.分岐菅
                    Dim inItems = From tb In socMidTube
                               Where GetObjectType(tb.OutItems(0)) = ObjectTypeKeys.室内機

                    '室外機－分岐管
                    '全体の設定
                    If ouMidItems.Any Then
                        ' These LINQ queries are deferred, so each Any and each For Each runs them
                        ' again over socMidTube.
                        For Each tb In ouMidItems
                            If Not alreadyTubes.Contains(tb) Then
                                tb.Length = manualLen_MainPipe
                                alreadyTubes.Add(tb)
                            End If
                        Next
                    End If
                    '分岐管－分岐管
                    '全体の設定
                    If inMidItems.Any AndAlso IsInclude(_tubingSystem.LcType, LCType.SplitDoubleTwin) Then
                        For Each tb In inMidItems
                            If Not alreadyTubes.Contains(tb) Then
                                tb.Length = manualLen_BranchngPipe
                                alreadyTubes.Add(tb)
                            End If
                        Next
                    End If
                    '分岐管－室内機
                    '全体の設定
                    If inItems.Any AndAlso IsInclude(_tubingSystem.LcType, LCType.SplitTwin,
                                                LCType.SplitTriple, LCType.SplitDoubleTwin) Then
                        For Each tb In inItems
                            If Not alreadyTubes.Contains(tb) Then
                                tb.Length = manualLen_InOutPipe
                                alreadyTubes.Add(tb)
                            End If
                        Next
                    End If
                Else
                    '三分岐
                    '各配管長を設定する
                    For Each tb As Tube In _tubingSystem.Tubes
                        ' All remaining systems use the same three-role rule as the 3-way unit
                        ' case: main tube, tubes into an IndoorUnit, and every other tube.
                        If tb.IsMainTube Then
                            tb.Length = manualLen_MainPipe
                        Else
                            If tb.OutItems.Count > 0 AndAlso TypeOf (tb.OutItems(0)) Is IndoorUnit Then
                                tb.Length = manualLen_InOutPipe
                            Else
                                tb.Length = manualLen_BranchngPipe
                            End If
                        End If
                    Next
                End If
            End If

            ' ubRealLength is the largest GetIndoorUnitFarthestRealLength over all indoor units,
            ' computed after the tube lengths above are written. It is 0 when there are no indoor
            ' units.
            ubRealLength = 0
            For Each unit As IndoorUnit In _tubingSystem.IndoorUnits
                ubRealLength = Math.Max(ubRealLength, _tubingSystem.GetIndoorUnitFarthestRealLength(unit))
            Next

            ' Shifts the main tube by the gap between that farthest length and qLen. Farthest 55
            ' with qLen 50 and main 20 gives main 15; farthest 45 gives main 25. A reduction that
            ' would leave the main tube at zero or below is not applied, and manual mode skips
            ' this step.
            If qLen > 0 AndAlso _tubingSystem.MainTube IsNot Nothing Then
                '自動設定長がある場合
                If ubRealLength > qLen AndAlso _tubingSystem.MainTube.Length - (ubRealLength - qLen) > 0 Then
                    '延長配管の最大長が自動計算長よりも長い場合
                    '主管の長さを調整する
                    _tubingSystem.MainTube.Length -= (ubRealLength - qLen)

                ElseIf ubRealLength < qLen Then
                    '延長配管の最大長が自動計算長よりも短い場合
                    '主管の長さを調整する
                    _tubingSystem.MainTube.Length += (qLen - ubRealLength)

                End If

            End If

            ubToPmvLimit = 0
            ' The limit is Limit1 of the first FixedDatas.LimitValues entry whose ItemNo is 1044.
            ' Without such an entry it stays 0.
            For Each fixLimit As FixedLimitValue In FixedDatas.LimitValues
                If fixLimit.ItemNo = 1044 Then
                    ubToPmvLimit = fixLimit.Limit1
                    Exit For
                End If
            Next

            ' For a unit with PMVConnect set, PMVtoIULength becomes the smaller of its connecting
            ' tube's length and the limit; for example, a 4.2 tube with limit 3 gives 3. Units
            ' with no connecting tube are skipped.
            For Each unit As IndoorUnit In _tubingSystem.IndoorUnits
                If unit.PMVConnect Then
                    Dim inCon = unit.GetConnectTube
                    If inCon Is Nothing Then Continue For

                    If inCon.Length > ubToPmvLimit Then
                        unit.PMVtoIULength = ubToPmvLimit
                    Else
                        unit.PMVtoIULength = inCon.Length
                    End If
                End If
            Next

            ' Clearing the inputs makes the distribution one-shot for ordinary users, since a
            ' later call then finds all four at zero. Quotation-only users keep the inputs, so
            ' each call repeats the same distribution.
            If Not RootConstants.IsQuotationOnlyUser Then
                _tubingSystem.AutomaticFarthestPipeLength = 0
                _tubingSystem.ManualMainPipeLength = 0
                _tubingSystem.ManualBranchngPipeLength = 0
                _tubingSystem.ManualIndoorUnitConnectPipeLength = 0
            End If
        End If

    End Sub
    ''' <summary>
    ''' Copies pending design values from the indoor unit onto the tube in its first in item. It
    ''' does nothing if there is no in item or if that item is not a Tube.
    ''' </summary>
    Public Sub SetDesignPipeLength(iu As IndoorUnit)
        If iu.InItems.Count <= 0 Then Exit Sub
        Dim muConTube = TryCast(iu.InItems(0), Tube)
        If muConTube Is Nothing Then Exit Sub

        ' Each value is applied only when positive and is then reset to 0 on the unit, so it is
        ' used once. A zero or negative value leaves the tube's current setting untouched. The
        ' five fields are handled independently, so any subset of them may be applied.
        If iu.ForDesignPipeLength > 0 Then
            muConTube.Length = iu.ForDesignPipeLength
            iu.ForDesignPipeLength = 0
        End If

        If iu.ForDesignEquivalentRatio > 0 Then
            muConTube.EquivalentCoef = iu.ForDesignEquivalentRatio
            iu.ForDesignEquivalentRatio = 0
        End If

        If iu.ForDesignBendCount > 0 Then
            muConTube.BendCountNormal = iu.ForDesignBendCount
            iu.ForDesignBendCount = 0
        End If

        If iu.ForDesignLongBendCount > 0 Then
            muConTube.BendCountLong = iu.ForDesignLongBendCount
            iu.ForDesignLongBendCount = 0
        End If

        If iu.ForDesignEquivalentLength > 0 Then
            muConTube.EquivalentLength = iu.ForDesignEquivalentLength
            iu.ForDesignEquivalentLength = 0
        End If
    End Sub
#End Region

End Class
