' Checks the hand-drawn control and power wires on the active floor, records problems in the
' tubing system's error list, and computes a pressure loss for each indoor unit along the tubing.
' Each wiring check first clears its own error type. It then returns early when the system lacks
' outdoor or indoor units or the matching separate-floor manual wiring flag is off, and otherwise
' applies a fixed order of rules to a deferred query of the floor's wires. The power-wiring rules
' get their texts from GetPowerWiringErrorMessage, which writes the shared _descStr and _advStr
' fields and reports whether an identical item already exists, so each call must be followed
' directly by the Add that reads those fields. CalcPressureLossCheck sums the main-tube loss once
' and adds each unit's remaining tubes through GetPressureLossValue, which also walks riser chains
' upstream.
Imports Belnedex.CadDrawing
Imports Belnedex.DrawingObjects
Imports Belnedex.ExBook.EC
Imports MultiLanguageUtility
Imports ST.Common
Imports VALVIRIO.SystemDrawing.Model.ErrorChecking
Imports VALVIRIO.SystemDrawing.Model.TubingSystem

Partial Public Class TubingSystemErrorCheck

    ''' <summary>電線エラーチェック</summary>
    Public Sub ErrorChk_ControlWiring()

        ' Earlier manual-wire items are cleared first so repeated runs do not pile up, and this
        ' happens even on the large PAC path below.
        _tubingSystem.ErrorLists.RemoveAtTypeKey(ErrorListTypeKeys.ManualWire)

        ' Large PAC systems go to a separate routine and skip every rule below.
        If _tubingSystem.isLargePAC Then
            ErrorCheck_LargePAC_Wiring()
            Exit Sub
        End If

        '室外室内機が両方ない場合はチェックを行わない
        If (_tubingSystem.OutdoorUnits.Any AndAlso _tubingSystem.IndoorUnits.Any) = False Then Exit Sub
        If _tubingSystem.SeparateFloorManualWiringFlag = False Then Exit Sub

        ' Deferred query: each Any, First or For Each below filters ControlWires by the active
        ' floor again, so it reflects the collection at that moment.
        Dim wires = From wr As ControlWire In _tubingSystem.ControlWires
                    Where wr.FloorKey = _tubingSystem.ActiveFloorKey
                    Select wr

        ' With no wires on this floor, a Critical item is raised only if something there needs
        ' wiring: an outdoor unit, an indoor unit, or at least two risers that together carry 配管
        ' both out and in.
        If wires.Any = False Then
            Dim emptyCheck As Boolean = False

            '階に室外機が存在している場合
            If (From ou In _tubingSystem.OutdoorUnits
                Where ou.FloorKey = _tubingSystem.ActiveFloorKey
                Select ou).Any Then
                emptyCheck = True
            ElseIf (From iu In _tubingSystem.IndoorUnits
                    Where iu.FloorKey = _tubingSystem.ActiveFloorKey
                    Select iu).Any Then
                '階に室内機が存在している場合
                emptyCheck = True
            Else
                Dim rs = From r In _tubingSystem.Risers
                         Where r.FloorKey = _tubingSystem.ActiveFloorKey
                         Select r

                ' Needs two or more risers, and outCheck and inCheck may come from different
                ' risers, e.g. riser A whose first out item is 配管 plus riser B whose first in item
                ' is 配管 together set emptyCheck.
                If rs.Any AndAlso rs.Count > 1 Then
                    Dim outCheck As Boolean = False
                    Dim inCheck As Boolean = False
                    For Each r In rs
                        If r.OutItems.Count > 0 _
                            AndAlso GlobalModule.GetObjectType(r.OutItems(0)) = ObjectTypeKeys.配管 Then
                            outCheck = True
                        End If
                        If r.InItems.Count > 0 _
                            AndAlso GlobalModule.GetObjectType(r.InItems(0)) = ObjectTypeKeys.配管 Then
                            inCheck = True
                        End If
                    Next
                    If outCheck AndAlso inCheck Then
                        emptyCheck = True
                    End If

                End If
            End If

            If emptyCheck Then
                _descStr = _langUty.GetString("D0063M0326")
                Dim item As ErrorListItem = _tubingSystem.ErrorLists.Add(ErrorListTypeKeys.ManualWire, _descStr, ErrorLevelKeys.Critical, Nothing)
                _advStr = _langUty.GetString("D0063M0327")
                item.SubMessage = _advStr
                ' Without wires nothing else can be checked, so the method ends after this one
                ' Critical item.
                Exit Sub
            End If
        End If

        ' Wires with exactly one input and two outputs give a Warning with no target object, and
        ' the sub-message gets the value 2 in base length units converted to the display unit with
        ' its unit text.
        Dim tempWireCount = From cw In wires
                            Where cw.InItems.Count = 1 AndAlso cw.OutItems.Count = 2
                            Select cw

        If tempWireCount.Any = True Then
            _descStr = _langUty.GetString("D0063M0318")
            Dim item As ErrorListItem = _tubingSystem.ErrorLists.Add(ErrorListTypeKeys.ManualWire, _descStr, ErrorLevelKeys.Warning, Nothing)
            _advStr = _langUty.GetString("D0063M0319")
            _advStr = ReplaceErrorText(_advStr, _unitSet.BaseUnitToUnitWithUnitText(GlobalModule.PhysicalUnitType.Length, 2, True, False), "", "")
            item.SubMessage = _advStr
        End If

        ' More than two outputs from one input is an Alert that points at the first such wire.
        Dim tempSubWireCount = From cw In wires
                               Where cw.InItems.Count = 1 AndAlso cw.OutItems.Count > 2
                               Select cw

        If tempSubWireCount.Any = True Then
            _descStr = _langUty.GetString("D0063M0320")
            Dim item As ErrorListItem = _tubingSystem.ErrorLists.Add(ErrorListTypeKeys.ManualWire, _descStr, ErrorLevelKeys.Alert, tempSubWireCount.First)
            _advStr = _langUty.GetString("D0063M0321")
            item.SubMessage = _advStr
        End If

        ' Multiple inputs take precedence: the unconnected-end rule in the Else branch runs only
        ' when no wire on the floor has more than one input, so at most one of these two Alerts
        ' appears.
        Dim tempMultiWireCount = From cw In wires
                                 Where cw.InItems.Count > 1
                                 Select cw

        If tempMultiWireCount.Any = True Then
            _descStr = _langUty.GetString("D0063M0322")
            Dim iDescItem As ErrorListItem = _tubingSystem.ErrorLists.Add(ErrorListTypeKeys.ManualWire, _descStr, ErrorLevelKeys.Alert, tempMultiWireCount.First)
            _advStr = _langUty.GetString("D0063M0323")
            iDescItem.SubMessage = _advStr
        Else

            ' A wire with no input or no output is treated as unconnected at one end.
            Dim tempNonConnectiveCount = From cw In wires
                                         Where cw.InItems.Count = 0 OrElse cw.OutItems.Count = 0
                                         Select cw

            If tempNonConnectiveCount.Any = True Then
                _descStr = _langUty.GetString("D0063M0324")
                Dim iDescItem As ErrorListItem = _tubingSystem.ErrorLists.Add(ErrorListTypeKeys.ManualWire, _descStr, ErrorLevelKeys.Alert, tempNonConnectiveCount.First)
                _advStr = _langUty.GetString("D0063M0325")
                iDescItem.SubMessage = _advStr
            End If
        End If

        ' Every indoor unit on the active floor that has a shape must be reached by some wire,
        ' either logically or by drawn position.
        For Each item As IndoorUnit In From minItem As IndoorUnit In _tubingSystem.IndoorUnits
                                       Where minItem.Shape IsNot Nothing _
                                           AndAlso minItem.FloorKey = _tubingSystem.ActiveFloorKey

            Dim tempConnectionCheck As Boolean = True

            ' 架空線で繋がっている場合は未接続エラーは出さない
            Dim iCheckItem As ControlWire
            For Each iCheckItem In wires
                ' A wire whose single output is this unit, matched by Key, counts as a connection.
                If iCheckItem.OutItems.Count = 1 Then
                    If TypeOf iCheckItem.OutItems(0) Is IndoorUnit Then
                        If item.Key = CType(iCheckItem.OutItems(0), IndoorUnit).Key Then
                            tempConnectionCheck = False
                            Exit For
                        End If
                    End If
                End If
                '   選択した室内機と重なっている場合未接続エラーは出さない
                If iCheckItem.Shape IsNot Nothing Then
                    Dim iStart As SdoPoint = iCheckItem.Shape.Vertexes.Item(0)
                    Dim iEnd As SdoPoint = iCheckItem.Shape.Vertexes.Item(iCheckItem.Shape.Vertexes.Count - 1)

                    '矩形の領域をちょっと大きめにして判定
                    Dim targetRect As New SdoRectRegion(item.Shape.RectRegion)
                    ' The unit's rectangle grows by 10 on every side, e.g. X1=100 and X2=200
                    ' become 90 and 210, so an endpoint at X=205 still counts as touching.
                    targetRect.X1 -= 10
                    targetRect.X2 += 10
                    targetRect.Y1 -= 10
                    targetRect.Y2 += 10

                    If targetRect.InPoint(iStart) OrElse targetRect.InPoint(iEnd) Then
                        tempConnectionCheck = False
                        Exit For
                    End If
                End If
            Next iCheckItem

            ' Only the first unconnected unit is reported, because Exit Sub stops the loop before
            ' later units are examined.
            If tempConnectionCheck = True Then
                _descStr = _langUty.GetString("D0063M0326")
                Dim iItem As ErrorListItem = _tubingSystem.ErrorLists.Add(ErrorListTypeKeys.ManualWire, _descStr, ErrorLevelKeys.Critical, item)
                _advStr = _langUty.GetString("D0063M0327")
                iItem.SubMessage = _advStr
                Exit Sub
            End If
        Next

    End Sub

    ''' <summary>電源配線エラーチェック</summary>
    Public Sub ErrorChk_PowerWiring()

        ' Only ManualPowerWire items are cleared, so any duplicate found later by
        ' GetPowerWiringErrorMessage was added during this same run.
        _tubingSystem.ErrorLists.RemoveAtTypeKey(ErrorListTypeKeys.ManualPowerWire)

        '室外室内機が両方ない場合はチェックを行わない
        If (_tubingSystem.OutdoorUnits.Any AndAlso _tubingSystem.IndoorUnits.Any) = False Then Exit Sub
        ' Power-wire rules apply only to VRF or PAC systems, and only when separate-floor manual
        ' power wiring is enabled.
        If (_tubingSystem.IsVRF OrElse _tubingSystem.isPAC) = False Then Exit Sub
        If _tubingSystem.SeparateFloorManualPowerWiringFlag = False Then Exit Sub

        Dim wires = From wr As PowerWire In _tubingSystem.PowerWires
                    Where wr.FloorKey = _tubingSystem.ActiveFloorKey
                    Select wr

        ' Same emptiness rule as the control-wire check: outdoor or indoor units on the floor, or
        ' two or more risers carrying 配管 out and in.
        If wires.Any = False Then
            Dim emptyCheck As Boolean = False

            '階に室外機が存在している場合
            If (From ou In _tubingSystem.OutdoorUnits
                Where ou.FloorKey = _tubingSystem.ActiveFloorKey
                Select ou).Any Then
                emptyCheck = True
            ElseIf (From iu In _tubingSystem.IndoorUnits
                    Where iu.FloorKey = _tubingSystem.ActiveFloorKey
                    Select iu).Any Then
                '階に室内機が存在している場合
                emptyCheck = True
            Else
                Dim rs = From r In _tubingSystem.Risers
                         Where r.FloorKey = _tubingSystem.ActiveFloorKey
                         Select r

                If rs.Any AndAlso rs.Count > 1 Then
                    Dim outCheck As Boolean = False
                    Dim inCheck As Boolean = False
                    For Each r In rs
                        If r.OutItems.Count > 0 _
                            AndAlso GlobalModule.GetObjectType(r.OutItems(0)) = ObjectTypeKeys.配管 Then
                            outCheck = True
                        End If
                        If r.InItems.Count > 0 _
                            AndAlso GlobalModule.GetObjectType(r.InItems(0)) = ObjectTypeKeys.配管 Then
                            inCheck = True
                        End If
                    Next
                    If outCheck AndAlso inCheck Then
                        emptyCheck = True
                    End If

                End If
            End If

            If emptyCheck Then
                ' GetPowerWiringErrorMessage fills _descStr and _advStr, and a False result means
                ' an identical item exists, so nothing is added; the item itself is added at
                ' Warning level.
                If GetPowerWiringErrorMessage(ErrorCheck_PowerSupply.機器有り_電源配線無し) = False Then Exit Sub
                _tubingSystem.ErrorLists.Add(ErrorListTypeKeys.ManualPowerWire, _descStr, ErrorLevelKeys.Warning, Nothing).SubMessage = _advStr
                Exit Sub
            End If
        End If

        Dim tempWires As IEnumerable(Of PowerWire)

        ' The next four rules each select wires by DrawColorType and report only the first wire in
        ' a category, and AndAlso runs the message lookup only when such wires exist.
        tempWires = From pw In wires
                    Where pw.DrawColorType = TubingSystem.PowerBaseData.ColorType.未接続
                    Select pw

        If tempWires.Any AndAlso GetPowerWiringErrorMessage(ErrorCheck_PowerSupply.未接続の電源配線有り) Then
            _tubingSystem.ErrorLists.Add(ErrorListTypeKeys.ManualPowerWire, _descStr, ErrorLevelKeys.Warning, tempWires.First).SubMessage = _advStr
        End If

        tempWires = From pw In wires
                    Where pw.DrawColorType = TubingSystem.PowerBaseData.ColorType.混在
                    Select pw

        ' Every case in GetPowerWiringErrorMessage loads the same two strings, so once one Warning
        ' from these rules is in the list, later Warning-level lookups match it and return False,
        ' and those rules add nothing.
        If tempWires.Any AndAlso GetPowerWiringErrorMessage(ErrorCheck_PowerSupply.複数種類の室内機に接続) Then
            _tubingSystem.ErrorLists.Add(ErrorListTypeKeys.ManualPowerWire, _descStr, ErrorLevelKeys.Warning, tempWires.First).SubMessage = _advStr
        End If

        tempWires = From pw In wires
                    Where pw.DrawColorType = TubingSystem.PowerBaseData.ColorType.個別電源混在
                    Select pw

        If tempWires.Any AndAlso GetPowerWiringErrorMessage(ErrorCheck_PowerSupply.異なる電源性能の室内機同士を接続) Then
            _tubingSystem.ErrorLists.Add(ErrorListTypeKeys.ManualPowerWire, _descStr, ErrorLevelKeys.Warning, tempWires.First).SubMessage = _advStr
        End If

        tempWires = From pw In wires
                    Where pw.DrawColorType = TubingSystem.PowerBaseData.ColorType.室外機混在
                    Select pw

        If tempWires.Any AndAlso GetPowerWiringErrorMessage(ErrorCheck_PowerSupply.室外機側と室内機側に接続) Then
            _tubingSystem.ErrorLists.Add(ErrorListTypeKeys.ManualPowerWire, _descStr, ErrorLevelKeys.Warning, tempWires.First).SubMessage = _advStr
        End If

        ' Same connection test as the control-wire loop: a wire whose single output is the unit,
        ' or a wire endpoint within 10 of the unit's rectangle.
        For Each item As IndoorUnit In From minItem As IndoorUnit In _tubingSystem.IndoorUnits
                                       Where minItem.Shape IsNot Nothing _
                                           AndAlso minItem.FloorKey = _tubingSystem.ActiveFloorKey

            Dim tempConnectionCheck As Boolean = True

            ' 架空線で繋がっている場合は未接続エラーは出さない
            Dim iCheckItem As PowerWire
            For Each iCheckItem In wires
                If iCheckItem.OutItems.Count = 1 Then
                    If TypeOf iCheckItem.OutItems(0) Is IndoorUnit Then
                        If item.Key = CType(iCheckItem.OutItems(0), IndoorUnit).Key Then
                            tempConnectionCheck = False
                            Exit For
                        End If
                    End If
                End If
                '   選択した室内機と重なっている場合未接続エラーは出さない
                If iCheckItem.Shape IsNot Nothing Then
                    Dim iStart As SdoPoint = iCheckItem.Shape.Vertexes.Item(0)
                    Dim iEnd As SdoPoint = iCheckItem.Shape.Vertexes.Item(iCheckItem.Shape.Vertexes.Count - 1)

                    '矩形の領域をちょっと大きめにして判定
                    Dim targetRect As New SdoRectRegion(item.Shape.RectRegion)
                    targetRect.X1 -= 10
                    targetRect.X2 += 10
                    targetRect.Y1 -= 10
                    targetRect.Y2 += 10

                    If targetRect.InPoint(iStart) OrElse targetRect.InPoint(iEnd) Then
                        tempConnectionCheck = False
                        Exit For
                    End If
                End If
            Next iCheckItem

            If tempConnectionCheck = True Then
                ' A duplicate ends the loop with Exit For, which also ends the method; otherwise
                ' the first unconnected unit is reported and the method returns.
                If GetPowerWiringErrorMessage(ErrorCheck_PowerSupply.配線未接続室内機有り) = False Then Exit For
                _tubingSystem.ErrorLists.Add(ErrorListTypeKeys.ManualPowerWire, _descStr, ErrorLevelKeys.Warning, item).SubMessage = _advStr
                Exit Sub
            End If
        Next

    End Sub

    ''' <summary>電源配線エラーメッセージ取得（同じエラーが既にある場合はFalse）</summary>
    Public Function GetPowerWiringErrorMessage(getErrorType As ErrorCheck_PowerSupply) As Boolean
        ' Defaults to True so that a new item can be added; a value that matches no case leaves
        ' errLevel at Note and keeps whatever _descStr and _advStr held before.
        Dim result As Boolean = True
        Dim errLevel As ErrorLevelKeys = ErrorLevelKeys.Note
        Dim errType As ErrorListTypeKeys = ErrorListTypeKeys.ManualPowerWire

        ' Each case sets the shared _descStr and _advStr fields as a side effect, and callers read
        ' them right after this returns.
        Select Case getErrorType
            Case ErrorCheck_PowerSupply.機器有り_電源配線無し
                errLevel = ErrorLevelKeys.Critical
                _descStr = _langUty.GetString("D0063M0385")
                _advStr = _langUty.GetString("D0063M0325")
            Case ErrorCheck_PowerSupply.未接続の電源配線有り
                errLevel = ErrorLevelKeys.Warning
                _descStr = _langUty.GetString("D0063M0385")
                _advStr = _langUty.GetString("D0063M0325")
            Case ErrorCheck_PowerSupply.複数種類の室内機に接続
                errLevel = ErrorLevelKeys.Warning
                _descStr = _langUty.GetString("D0063M0385")
                _advStr = _langUty.GetString("D0063M0325")
            Case ErrorCheck_PowerSupply.異なる電源性能の室内機同士を接続
                errLevel = ErrorLevelKeys.Warning
                _descStr = _langUty.GetString("D0063M0385")
                _advStr = _langUty.GetString("D0063M0325")
            Case ErrorCheck_PowerSupply.室外機側と室内機側に接続
                errLevel = ErrorLevelKeys.Warning
                _descStr = _langUty.GetString("D0063M0385")
                _advStr = _langUty.GetString("D0063M0325")
            Case ErrorCheck_PowerSupply.ループ配線
                errLevel = ErrorLevelKeys.Warning
                _descStr = _langUty.GetString("D0063M0385")
                _advStr = _langUty.GetString("D0063M0325")
            Case ErrorCheck_PowerSupply.漏電ブレーカー無し
                errLevel = ErrorLevelKeys.Warning
                _descStr = _langUty.GetString("D0063M0385")
                _advStr = _langUty.GetString("D0063M0325")
            Case ErrorCheck_PowerSupply.配線未接続室内機有り
                errLevel = ErrorLevelKeys.Critical
                _descStr = _langUty.GetString("D0063M0385")
                _advStr = _langUty.GetString("D0063M0325")
        End Select

        ' An item counts as identical only when type, level, message and sub-message all match,
        ' and the level compared is the one chosen above.
        For Each errItem As ErrorListItem In _tubingSystem.ErrorLists
            If errItem.ErrorTypeKey = errType AndAlso errItem.ErrorLevel = errLevel _
                AndAlso errItem.ErrorMessage = _descStr AndAlso errItem.SubMessage = _advStr Then
                result = False
                Exit For
            End If
        Next

        Return result
    End Function

    ''' <summary>圧力損失チェック（最大の圧力損失と該当室内機を返す）</summary>
    Public Function CalcPressureLossCheck(ByRef errorIu As IndoorUnit) As Decimal
        ' Stays 0 when nothing is checked; errorIu is ByRef and is written only when a unit's loss
        ' exceeds the running maximum, so it keeps the caller's value if every loss is 0.
        Dim maxLoss As Decimal = 0

        ' When the system is not a pressure-loss target, the method returns 0 without touching any
        ' unit's PressureLoss.
        If _tubingSystem.PressureLossCheckTargetCheck() = False Then
            Return maxLoss
        End If

        If _tubingSystem.OutdoorUnits.Any AndAlso _tubingSystem.IndoorUnits.Any Then
            Dim mainTubes As New List(Of Tube)
            ' Collects the main tubes into mainTubes; their loss is summed once at the MainTube
            ' position and shared by every indoor unit.
            _tubingSystem.Connection.GetMainTubeLength(_tubingSystem.MainTube, False, Nothing, mainTubes)

            Dim mainLoss As Decimal = 0
            For Each mainTb As Tube In mainTubes
                mainLoss += FixedDatas.PressureLosts.GetLostValue(mainTb, mainTb, GlobalModule.CalcPressureLostPos.MainTube)
            Next

            Dim typicalOu As OutdoorUnit = _tubingSystem.OutdoorUnits.Typical

            For Each iu As IndoorUnit In _tubingSystem.IndoorUnits
                Dim loss As Decimal = 0
                loss += mainLoss

                ' Adds each tube connecting this unit toward the typical outdoor unit, skipping
                ' main tubes already counted, e.g. mainLoss 3.0 plus branch tubes of 1.2 and 0.5
                ' gives PressureLoss 4.7.
                For Each tb As Tube In _tubingSystem.Connection.GetTopConnectedTubes(iu, typicalOu, Nothing)
                    If mainTubes.Contains(tb) = False Then
                        ' The literal zeros are passed to ByRef parameters, so the branch and
                        ' indoor-side split computed there is discarded here.
                        loss += GetPressureLossValue(tb, mainTubes, 0, 0)
                    End If
                Next

                iu.PressureLoss = loss
                ' Strict comparison keeps the first unit when losses tie.
                If loss > maxLoss Then
                    maxLoss = loss
                    errorIu = iu
                End If
            Next
        Else
            ' Without both unit kinds, every indoor unit's loss is reset to 0 and 0 is returned.
            For Each iu As IndoorUnit In _tubingSystem.IndoorUnits
                iu.PressureLoss = 0
            Next
        End If

        Return maxLoss
    End Function

    ''' <summary>配管の圧力損失取得</summary>
    Public Function GetPressureLossValue(tb As Tube, tbs As List(Of Tube), ByRef betweenBranches As Decimal, ByRef indoorUnitConnection As Decimal) As Decimal
        ' Returns the loss of tb plus the risers feeding it, and adds the same amounts, split by
        ' position, to betweenBranches and indoorUnitConnection, so the two increments always sum
        ' to the returned value.
        Dim loss As Decimal = 0

        ' Tubes already in tbs contribute nothing, which keeps main tubes from being counted
        ' twice.
        If tbs.Contains(tb) = False Then
            loss += FixedDatas.PressureLosts.GetLostValue(tb, tb, GlobalModule.CalcPressureLostPos.None)

            ' The tube's own loss counts as indoor-unit connection when its first output is a 室内機,
            ' and as between branches otherwise.
            If tb.OutItems.Count > 0 AndAlso GlobalModule.GetObjectType(tb.OutItems(0)) = ObjectTypeKeys.室内機 Then
                indoorUnitConnection += loss
            Else
                betweenBranches += loss
            End If

            If tb.InItems.Count > 0 AndAlso GlobalModule.GetObjectType(tb.InItems(0)) = ObjectTypeKeys.立ち管 Then
                Dim inItem As Object = tb.InItems(0)
                Dim branchFlag As Boolean = False

                ' Walks upstream through chained risers until one has no tube, its tube is already
                ' in tbs, or its first input is not another 立ち管.
                Do
                    Dim riserItem As Riser = CType(inItem, Riser)
                    If riserItem.Tube Is Nothing OrElse tbs.Contains(riserItem.Tube) Then Exit Do

                    ' branchFlag latches: once a riser is a branch, or the tube does not feed a
                    ' 室内機, that riser and every riser further upstream use BetweenBranch, e.g. a
                    ' chain A (not branch), B (branch), C (not branch) above a tube into an indoor
                    ' unit gives A IndoorUnit, then B and C BetweenBranch.
                    If branchFlag OrElse riserItem.IsBranch _
                        OrElse (tb.OutItems.Count > 0 AndAlso GlobalModule.GetObjectType(tb.OutItems(0)) <> ObjectTypeKeys.室内機) Then
                        Dim riserLoss As Decimal = FixedDatas.PressureLosts.GetLostValue(riserItem.Tube, riserItem, GlobalModule.CalcPressureLostPos.BetweenBranch)
                        loss += riserLoss
                        betweenBranches += riserLoss
                        branchFlag = True
                    Else
                        Dim riserLoss As Decimal = FixedDatas.PressureLosts.GetLostValue(riserItem.Tube, riserItem, GlobalModule.CalcPressureLostPos.IndoorUnit)
                        loss += riserLoss
                        indoorUnitConnection += riserLoss
                    End If

                    If riserItem.InItems.Count <= 0 OrElse GlobalModule.GetObjectType(riserItem.InItems(0)) <> ObjectTypeKeys.立ち管 Then Exit Do
                    inItem = riserItem.InItems(0)
                Loop
            End If
        End If

        Return loss
    End Function

End Class
