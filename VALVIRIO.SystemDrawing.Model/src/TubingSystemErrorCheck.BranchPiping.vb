' Runs the branch-piping checks of the tubing system and adds the errors it finds to
' _tubingSystem.ErrorLists. ErrorCheck_Branches checks header joints first: their own error
' states, the capacity of each outlet against the port limit, and the port-count limit set by the
' outdoor unit. For 3-way systems it then checks flow selectors for capacity, unit count, pipe
' length and DX kits. CheckMerged2Ports serves that check by finding two outlet ports of a multi
' flow selector that feed the same branch. The other routines check indoor unit capacity against
' the outdoor unit limit, and each entry gets a localized message and sub-message through the
' shared _descStr and _advStr fields.
Imports System.Text
Imports Belnedex.DrawingObjects.SdoCollection
Imports Belnedex.CadDrawing.SpgDocumentInterface
Imports Belnedex.CadDrawing.SpgDocument
Imports Belnedex.CadDrawing.SpgDocumentUtility
Imports MultiLanguageUtility
Imports IY = Belnedex.ExBook.EC.BelnedexYenBook

Partial Public Class TubingSystemErrorCheck
#Region "メンバー変数"
#End Region

#Region "配管エラー（店内配管）"

    ''' <summary>
    ''' ユニットエラー、分岐管エラー
    ''' </summary>
    Private Sub ErrorCheck_Branches()

        'ｋＷリニューアル：限界能力、設置可能能力
        'KWReplaceSupport
        Dim isKW As Boolean = GlobalModule.kWSelectSupport AndAlso _tubingSystem.PipingFactor <> GlobalModule.PipingFactors.HP
        ' Unit suffixes for every capacity message in this routine: kwStr2 is appended when values
        ' are in kW and kwStr1 otherwise. In the header checks isKW picks the suffix; in the later
        ' capacity outputs each master's IskW picks it.
        Dim kwStr1 As String = _langUty.GetString("D0014F0033")
        Dim kwStr2 As String = _langUty.GetString("D0001F0254")

        '配管設置状態エラーチェック
        'ヘッダーの吐出面積エラー、下流チェック
        'ヘッダーにつながるユニット合計能力エラーチェック
        Dim headerMaxCapacity As New Dictionary(Of HeaderJoint, Decimal)
        ' Each header has two independent checks: its stored ErrorState and the capacity below
        ' each of its outlets. Over-limit headers go into headerMaxCapacity and are reported after
        ' the loop.
        For Each header As HeaderJoint In Me._tubingSystem.HeaderJoints
            '吐出面積エラー、下流は分岐管が接続されている場合は出力しない
            Dim headeSerror As HeaderJoint.ErrorStates
            headeSerror = header.ErrorState
            ' Only OuCapacity and DownStream produce entries here, each as one Critical header
            ' error whose sub-message shows header.ErrorCapacity against header.ErrorLimit; any
            ' other state adds nothing.
            Select Case headeSerror
                Case HeaderJoint.ErrorStates.OuCapacity
                    '吐出面積エラー
                    _descStr = Me._langUty.GetString("D0063M0273")
                    ' The With block works on the entry that Add returns, so the sub-message built
                    ' inside is set on that same error.
                    With _tubingSystem.ErrorLists.Add(ErrorListTypeKeys.Header, _descStr, ErrorLevelKeys.Critical, header)
                        _advStr = Me._langUty.GetString("D0063M0274")
                        _advStr = Me.ReplaceErrorText(_advStr, String.Concat(header.ErrorCapacity.ToString, If(isKW, kwStr2, kwStr1)), String.Concat(header.ErrorLimit.ToString, If(isKW, kwStr2, kwStr1)), "")
                        .SubMessage = _advStr
                    End With

                Case HeaderJoint.ErrorStates.DownStream
                    '下流
                    _descStr = Me._langUty.GetString("D0063M0275")
                    With _tubingSystem.ErrorLists.Add(ErrorListTypeKeys.Header, _descStr, ErrorLevelKeys.Critical, header)
                        _advStr = Me._langUty.GetString("D0063M0276")
                        _advStr = Me.ReplaceErrorText(_advStr, String.Concat(header.ErrorCapacity.ToString, If(isKW, kwStr2, kwStr1)), String.Concat(header.ErrorLimit.ToString, If(isKW, kwStr2, kwStr1)), "")
                        .SubMessage = _advStr
                    End With
            End Select

            '能力エラー
            'ヘッダー数分ループ
            '子が接続されているヘッダー数分のエラー（1つの子が複数のヘッダーにつながっている場合は１個だけ）
            Dim errFlg As Boolean = False
            ' errCapacity keeps the value of the outlet being checked. Because the loop exits on
            ' the first outlet over the limit, the value stored for the header is that outlet's
            ' capacity, not the sum of all outlets.
            Dim errCapacity As Decimal = 0.0
            For Each outItem In header.OutItems
                'ユニットが接続されている配管か調べる
                If header.Master IsNot Nothing Then
                    '接続されているユニットの能力を得る
                    errCapacity = _tubingSystem.Connection.GetBottomConnectedIndoorUnitsCapacity(outItem, GlobalModule.CapacityKinds.ByHorsePower, GlobalModule.CoolHeatKeys.冷房, Nothing)
                    '常に馬力を返してくる
                    If isKW Then
                        ' In kW mode the horsepower value found above is replaced by a second
                        ' query in kW, so the comparison at the next step always uses matching
                        ' units.
                        errCapacity = _tubingSystem.Connection.GetBottomConnectedIndoorUnitsCapacity(outItem, GlobalModule.CapacityKinds.BykW, GlobalModule.CoolHeatKeys.冷房, Nothing)
                    End If
                    '限界能力との比較
                    Dim limitCapacity As Decimal
                    ' The limit comes from the header master and uses the same unit choice as the
                    ' capacity. Example: with PortMaxCapacity 6 and an outlet carrying 7.5, errFlg
                    ' is set and 7.5 is recorded.
                    limitCapacity = If(isKW, header.Master.PortMaxCapacitykW, header.Master.PortMaxCapacity)
                    If errCapacity > limitCapacity Then
                        errFlg = True
                        Exit For
                    End If
                End If
            Next
            ' The ContainsKey guard keeps one entry per header, so each header gets at most one
            ' capacity error.
            If errFlg AndAlso Not headerMaxCapacity.ContainsKey(header) Then
                headerMaxCapacity.Add(header, errCapacity)
            End If
        Next

        ' The limit shown in the message comes from the master again at output time. Its unit
        ' follows Master.IskW, not isKW.
        If headerMaxCapacity.Count > 0 Then
            _descStr = Me._langUty.GetString("D0063M0050")
            For Each maxCapa As KeyValuePair(Of HeaderJoint, Decimal) In headerMaxCapacity
                If maxCapa.Key.Master Is Nothing Then
                    Continue For
                End If
                ' Headers whose master is Nothing are skipped above, so Master can be read here
                ' without another check.
                Dim outputkW As Boolean = maxCapa.Key.Master.IskW
                Dim maxCapacity As Decimal = maxCapa.Key.Master.PortMaxCapacity
                If outputkW Then
                    maxCapacity = maxCapa.Key.Master.PortMaxCapacitykW
                End If
                With _tubingSystem.ErrorLists.Add(ErrorListTypeKeys.Header, _descStr, ErrorLevelKeys.Critical, maxCapa.Key)
                    _advStr = Me._langUty.GetString("D0063M0051")
                    _advStr = Me.ReplaceErrorText(_advStr, String.Concat(maxCapa.Value.ToString, If(outputkW, kwStr2, kwStr1)), String.Concat(maxCapacity.ToString, If(outputkW, kwStr2, kwStr1)), "")
                    .SubMessage = _advStr
                End With
            Next
        End If

        '室外機においてオイルトラップを配置する可能性がある場合で、かつ
        'ヘッダーにおいて吸入配管ポート数が2には限定されていない場合、
        Dim systemOu As FixedOutdoorUnit = Me._tubingSystem.GetSystemOuMaster
        ' This check runs only when the system outdoor unit has a header port limit, that is,
        ' anything other than 限定なし.
        If systemOu IsNot Nothing AndAlso systemOu.LimitHeaderPort <> GlobalModule.LimitHeaderPorts.限定なし Then
            'ヘッダーポート数超過は、
            Dim targetOuHeaders = Me._tubingSystem.HeaderJoints.Where(Function(h) h.Count > systemOu.LimitHeaderPort)
            Dim hasTargetOuHeader As Boolean = targetOuHeaders.Any
            If Not hasTargetOuHeader Then
                ' Only when no header exceeds the port count, headers with no master whose drawn
                ' shape is 90.0 wide or high are taken as targets.
                targetOuHeaders = Me._tubingSystem.HeaderJoints.Where(
                    Function(item) item.Master Is Nothing AndAlso item.Shape IsNot Nothing AndAlso
                    (DirectCast(item.Shape, Belnedex.DrawingObjects.SdoShape).Width = 90.0 OrElse DirectCast(item.Shape, Belnedex.DrawingObjects.SdoShape).Height = 90.0))
                hasTargetOuHeader = targetOuHeaders.Any()
            End If
            If hasTargetOuHeader Then
                _descStr = Me._langUty.GetString("D0063M0305")
                ' A single Alert is raised, attached to the Key of the first qualifying header,
                ' however many headers qualify.
                With Me._tubingSystem.ErrorLists.Add(ErrorListTypeKeys.Header, _descStr, ErrorLevelKeys.Alert, targetOuHeaders.First.Key)
                    _advStr = Me._langUty.GetString("D0063M0306")
                    .SubMessage = _advStr
                End With
            End If
        End If

        '3way配管の場合、流量分岐ユニットエラーチェック
        If _tubingSystem.SystemDivision.Is3way Then
            'FSが配置されていない
            If Me._tubingSystem.FlowSelectors.Count = 0 Then
                '流量分岐ユニットが配置されていません
                _descStr = Me._langUty.GetString("D0063M0198")
                ' With no flow selector placed, one Critical error with no target object is added
                ' and the routine returns, so none of the 3-way checks below run.
                With _tubingSystem.ErrorLists.Add(ErrorListTypeKeys.FSUnit, _descStr, ErrorLevelKeys.Critical, Nothing)
                    _advStr = Me._langUty.GetString("D0063M0199")
                    .SubMessage = _advStr
                End With
                Exit Sub
            End If

            'FS四方のエラーチェック
            Dim limitCapacity As New Dictionary(Of FlowSelector, Decimal)
            Dim limit2Capacity As New Dictionary(Of FlowSelector, Decimal)
            Dim limitCount As New Dictionary(Of FlowSelector, Integer)
            Dim limitLength As New Dictionary(Of FlowSelector, Decimal)
            Dim fsList As New List(Of FlowSelector)
            Dim isExistMultiInHeader As Boolean = False
            ' headerItem is passed to FindDownMFSorHeader for each outlet of a multi selector. The
            ' downstream error later targets whatever object it holds after those calls.
            Dim headerItem As Object = Nothing
            For Each fs As FlowSelector In _tubingSystem.FlowSelectors
                If fs.Master Is Nothing Then
                    Continue For
                End If
                Dim currentCapacity As Decimal = 0.0
                Dim unitCount As Integer = 0
                'kW選定の処理追加
                Dim output_kW As Boolean = fs.Master.IskW
                ' Multi selectors are checked port by port, each outlet on its own. Single
                ' selectors are checked once, as a total over every indoor unit below them.
                If fs.Master.IsMulti Then
                    For Each outItem In fs.OutItems
                        '下位がヘッダーか、または複数FSか
                        If Me.FindDownMFSorHeader(outItem, headerItem, Nothing) Then
                            isExistMultiInHeader = True
                        End If

                        ' The per-port limit is CoolCapacity in kW mode and CapacityHP otherwise.
                        ' It is set again for each outlet because a merged pair doubles it.
                        Dim maxCapacity As Decimal = If(output_kW, fs.Master.CoolCapacity, fs.Master.CapacityHP)
                        Dim isMerged As Boolean = False
                        ' isMerged is declared inside the loop, so it starts False for every
                        ' outlet. CheckMerged2Ports sets it only on the second port of a merged
                        ' pair.
                        Dim mergedByMultiFS As Boolean = CheckMerged2Ports(fs, outItem, isMerged)
                        If mergedByMultiFS Then
                            ' Two joined ports share one branch, so the pair is checked against
                            ' twice the single-port limit. Example: CapacityHP 8 gives a limit of
                            ' 16.
                            maxCapacity = maxCapacity + maxCapacity
                            ' The second port of a merged pair is skipped so the shared branch is
                            ' counted only once, from the first port. Its unit count is skipped
                            ' too.
                            If isMerged Then
                                Continue For
                            End If
                        End If

                        ' The capacity of all indoor units below this outlet is queried in the
                        ' unit chosen by the master's IskW, so it matches maxCapacity.
                        currentCapacity = _tubingSystem.Connection.GetBottomConnectedIndoorUnitsCapacity(outItem, If(output_kW, GlobalModule.CapacityKinds.BykW, GlobalModule.CapacityKinds.ByHorsePower), GlobalModule.CoolHeatKeys.冷房, Nothing)
                        ' Overruns go into limit2Capacity when the port is part of a merged pair
                        ' and into limitCapacity otherwise. Only the first overrun per selector is
                        ' kept.
                        If currentCapacity > maxCapacity Then
                            If mergedByMultiFS Then
                                If Not limit2Capacity.ContainsKey(fs) Then
                                    limit2Capacity.Add(fs, currentCapacity)
                                End If
                            Else
                                If Not limitCapacity.ContainsKey(fs) Then
                                    limitCapacity.Add(fs, currentCapacity)
                                End If
                            End If
                        End If
                        ' The unit count is taken per outlet and compared with MaxIUCount. The
                        ' first outlet over the limit fixes the reported count.
                        unitCount = _tubingSystem.Connection.GetBottomConnectedIndoorUnits(outItem, Nothing).Count
                        If unitCount > fs.Master.MaxIUCount AndAlso Not limitCount.ContainsKey(fs) Then
                            limitCount.Add(fs, unitCount)
                        End If
                    Next
                Else
                    ' A single selector adds up unit capacities itself and does not use the
                    ' connection capacity query.
                    currentCapacity = 0.0
                    Dim unitList As List(Of IndoorUnit) = _tubingSystem.Connection.GetBottomConnectedIndoorUnits(fs, Nothing)
                    For Each iu As IndoorUnit In unitList
                        If iu.Master Is Nothing Then Continue For
                        ' Units with no master, and DX kits with more than one valve, add nothing
                        ' to the total. They are still counted in unitCount below.
                        If iu.IsDxKit AndAlso iu.GetDxValveCount > 1 Then
                            Continue For
                        End If
                        ' In kW mode the total uses CoolCapacity, plus HotWaterCapacityHP for hot
                        ' water modules. Otherwise it adds each unit's CapacityCode.
                        If output_kW Then
                            currentCapacity = currentCapacity + iu.Master.CoolCapacity
                            If iu.IsHotWaterModule Then
                                currentCapacity = currentCapacity + iu.Master.HotWaterCapacityHP
                            End If
                        Else
                            currentCapacity = currentCapacity + iu.Master.CapacityCode
                        End If
                    Next
                    ' No ContainsKey guard is used here. Each pass of the outer loop handles a
                    ' different selector and adds at most once per dictionary.
                    If currentCapacity > If(output_kW, fs.Master.CoolCapacity, fs.Master.CapacityHP) Then
                        limitCapacity.Add(fs, currentCapacity)
                    End If
                    unitCount = _tubingSystem.Connection.GetBottomConnectedIndoorUnits(fs, Nothing).Count
                    If unitCount > fs.Master.MaxIUCount Then
                        limitCount.Add(fs, unitCount)
                    End If
                    ' Only BCCG selectors get a length check, on the pipe between the selector and
                    ' its indoor units.
                    If fs.Master.SeriesKey = GlobalModule.SeriesKeys.BCCG Then
                        Dim totalLength As Decimal = 0.0
                        Dim superiors As New List(Of Tube)

                        ' Tubes are collected without duplicates, so a trunk shared by several
                        ' units is counted once. Example: units sharing tube A (10) with own tubes
                        ' B (15) and C (20) give 45, not 55.
                        For Each iu As IndoorUnit In _tubingSystem.Connection.GetBottomConnectedIndoorUnits(fs, Nothing)
                            For Each tube As Tube In _tubingSystem.Connection.GetTopConnectedTubes(iu, fs, Nothing)
                                If Not superiors.Contains(tube) Then
                                    superiors.Add(tube)
                                End If
                            Next
                        Next
                        For Each tube As Tube In superiors
                            totalLength = totalLength + tube.Length
                        Next
                        ' The limit is 50, or 164 when the first region is NorthAmerica. The
                        ' message output below repeats these two literals, so changes must be made
                        ' in both places.
                        Dim limitLengthValue As Decimal = 50D
                        If Me._tubingSystem.Document.Properties.FirstRegion = GlobalModule.FirstRegionKeys.NorthAmerica Then
                            limitLengthValue = 164D
                        End If
                        If totalLength > limitLengthValue Then
                            limitLength.Add(fs, totalLength)
                        End If
                    End If
                End If
            Next
            ' エラー出力
            If isExistMultiInHeader AndAlso headerItem IsNot Nothing Then
                'HPの集合FSより小さい複数FSが下流にある場合はエラー
                _descStr = Me._langUty.GetString("D0063M0200")
                ' This error needs both conditions: a downstream header or multi selector was
                ' found, and headerItem is still set after the port loops. The entry is attached
                ' to headerItem, not to a flow selector.
                With _tubingSystem.ErrorLists.Add(ErrorListTypeKeys.FSUnit, _descStr, ErrorLevelKeys.Critical, headerItem)
                    _advStr = Me._langUty.GetString("D0063M0201")
                    .SubMessage = _advStr
                End With
            End If
            ' One Critical entry is added for each selector over its capacity. Selectors without a
            ' master never reached the dictionaries, so Master is always present here.
            If limitCapacity.Count > 0 Then
                _descStr = Me._langUty.GetString("D0063M0052")
                For Each maxCapa As KeyValuePair(Of FlowSelector, Decimal) In limitCapacity
                    Dim outputkW As Boolean = False

                    If maxCapa.Key.Master IsNot Nothing Then
                        outputkW = maxCapa.Key.Master.IskW
                    End If
                    With _tubingSystem.ErrorLists.Add(ErrorListTypeKeys.FSUnit, _descStr, ErrorLevelKeys.Critical, maxCapa.Key)
                        _advStr = Me._langUty.GetString("D0063M0053")
                        ' The reported limit is the single-port value, CoolCapacity or CapacityHP,
                        ' chosen by IskW just as in the check.
                        _advStr = Me.ReplaceErrorText(_advStr, String.Concat(maxCapa.Value.ToString, If(outputkW, kwStr2, kwStr1)), String.Concat(If(outputkW, maxCapa.Key.Master.CoolCapacity.ToString, maxCapa.Key.Master.CapacityHP.ToString), If(outputkW, kwStr2, kwStr1)), "")
                        .SubMessage = _advStr
                    End With
                Next
            End If
            ' Merged-pair overruns use the same message keys as plain overruns. Only the reported
            ' limit differs.
            If limit2Capacity.Count > 0 Then
                _descStr = Me._langUty.GetString("D0063M0052")
                For Each maxCapa As KeyValuePair(Of FlowSelector, Decimal) In limit2Capacity
                    Dim outputkW As Boolean = False
                    If maxCapa.Key.Master IsNot Nothing Then
                        outputkW = maxCapa.Key.Master.IskW
                    End If
                    With _tubingSystem.ErrorLists.Add(ErrorListTypeKeys.FSUnit, _descStr, ErrorLevelKeys.Critical, maxCapa.Key)
                        _advStr = Me._langUty.GetString("D0063M0053")
                        ' The limit text is rebuilt as twice the single-port value, through
                        ' Double, to match the doubled limit used in the check. Example:
                        ' CapacityHP 8 is shown as 16.
                        _advStr = Me.ReplaceErrorText(_advStr, String.Concat(maxCapa.Value.ToString, If(outputkW, kwStr2, kwStr1)), String.Concat(CStr(Convert.ToDouble(If(outputkW, maxCapa.Key.Master.CoolCapacity, maxCapa.Key.Master.CapacityHP)) * 2), If(outputkW, kwStr2, kwStr1)), "")
                        .SubMessage = _advStr
                    End With
                Next
            End If
            ' The sub-message gives the found unit count next to the master's MaxIUCount, with no
            ' unit suffix.
            If limitCount.Count > 0 Then
                _descStr = Me._langUty.GetString("D0063M0054")
                For Each maxCount As KeyValuePair(Of FlowSelector, Integer) In limitCount
                    With _tubingSystem.ErrorLists.Add(ErrorListTypeKeys.FSUnit, _descStr, ErrorLevelKeys.Critical, maxCount.Key)
                        _advStr = Me._langUty.GetString("D0063M0055")
                        _advStr = Me.ReplaceErrorText(_advStr, maxCount.Value.ToString, maxCount.Key.Master.MaxIUCount.ToString, "")
                        .SubMessage = _advStr
                    End With
                Next
            End If
            ' Lengths are shown in the display unit of _unitSet. Both the measured total and the
            ' limit are converted from base units.
            If limitLength.Count > 0 Then
                _descStr = Me._langUty.GetString("D0063M0060")
                For Each kvp As KeyValuePair(Of FlowSelector, Decimal) In limitLength

                    With _tubingSystem.ErrorLists.Add(ErrorListTypeKeys.FSUnit, _descStr, ErrorLevelKeys.Critical, kvp.Key)

                        ' The leading space separates the number from the length unit text in both
                        ' values.
                        Dim lenUnitText As String = String.Concat(" ", Me._unitSet.GetUnitText(GlobalModule.PhysicalUnitType.Length, True))
                        Dim lengthStr As String = String.Concat(Me._unitSet.BaseUnitToUnitText(GlobalModule.PhysicalUnitType.Length, kvp.Value, False, False), lenUnitText)
                        ' The limit is chosen again from the region with the same 50 and 164
                        ' literals used in the check.
                        Dim limitLengthStr As String = String.Concat(Me._unitSet.BaseUnitToUnitText(GlobalModule.PhysicalUnitType.Length, If(Me._tubingSystem.Document.Properties.FirstRegion = GlobalModule.FirstRegionKeys.NorthAmerica, 164D, 50D), False, False), lenUnitText)
                        _advStr = Me._langUty.GetString("D0063M0061")
                        _advStr = Me.ReplaceErrorText(_advStr, lengthStr, limitLengthStr, "")
                        .SubMessage = _advStr
                    End With
                Next
            End If


            '20130110 2系統だけ切替弁をつけ、もう一つの系統にも切替弁をつけるエラー HARながSPPHだけ
            Dim oneSysLongPipeCount As Integer = 0
            ' These counters track flow selectors that have a DX kit indoor unit below them: multi
            ' selectors in one pair, long-pipe selectors in the other. The first selector of each
            ' kind is the one the error is attached to.
            Dim oneSysLongPipeFS As FlowSelector = Nothing
            Dim oneSysMFSCount As Integer = 0
            Dim oneSysMFSFS As FlowSelector = Nothing
            ' The inner loop ends at the first DX kit found, so each selector adds at most one to
            ' one counter.
            For Each fs As FlowSelector In _tubingSystem.FlowSelectors
                If fs.Master IsNot Nothing Then
                    Dim ins As List(Of IndoorUnit) = _tubingSystem.Connection.GetBottomConnectedIndoorUnits(fs, Nothing)
                    For Each iu As IndoorUnit In ins
                        If iu.IsDxKit Then
                            ' Multi selectors are counted here and leave the unit loop, so the
                            ' long-pipe test below only ever applies to selectors that are not
                            ' multi.
                            If fs.Master.IsMulti Then
                                oneSysMFSCount = oneSysMFSCount + 1
                                If oneSysMFSFS IsNot Nothing Then
                                    Exit For
                                End If
                                oneSysMFSFS = fs
                                Exit For
                            End If
                            ' A non-multi selector that is not a long pipe keeps scanning its
                            ' units, but nothing more can change for it.
                            If fs.IsLongPipe Then
                                oneSysLongPipeCount = oneSysLongPipeCount + 1
                                If oneSysLongPipeFS IsNot Nothing Then
                                    Exit For
                                End If
                                oneSysLongPipeFS = fs
                                Exit For

                            End If
                        End If
                    Next
                End If
            Next
            ' Raised once, on the first long-pipe selector found, with the total count shown as
            ' "(xN)" after the sub-message.
            If oneSysLongPipeCount > 0 AndAlso oneSysLongPipeFS IsNot Nothing Then
                _descStr = Me._langUty.GetString("D0063M0230")
                With _tubingSystem.ErrorLists.Add(ErrorListTypeKeys.FSUnit, _descStr, ErrorLevelKeys.Critical, oneSysLongPipeFS)
                    _advStr = Me._langUty.GetString("D0063M0231")
                    _advStr &= "(x" & oneSysLongPipeCount.ToString & ")"
                    .SubMessage = _advStr
                End With
            End If
            ' The multi-selector case is reported the same way, on the first one found, with its
            ' count appended.
            If oneSysMFSCount > 0 AndAlso oneSysMFSFS IsNot Nothing Then
                _descStr = Me._langUty.GetString("D0063M0232")
                With _tubingSystem.ErrorLists.Add(ErrorListTypeKeys.FSUnit, _descStr, ErrorLevelKeys.Critical, oneSysMFSFS)
                    _advStr = Me._langUty.GetString("D0063M0233")
                    _advStr &= "(x" & oneSysMFSCount.ToString & ")"
                    .SubMessage = _advStr
                End With
            End If
        End If
    End Sub

    ''' <summary>
    ''' 二分管が合流の時の現在能力が制限能力より大きいかのチェック
    ''' </summary>
    Private Function CheckMerged2Ports(mfs As FlowSelector, outItem As Object, ByRef skip As Boolean) As Boolean
        ' Returns True when outItem and another outlet of the same selector lead into one branch
        ' through paired ports. skip is only ever set to True, so the caller must pass it in as
        ' False.
        Dim isMerged As Boolean = False
        ' Only the TBILE and TBDCI series can have merged ports. For every other series the result
        ' is False and skip is left unchanged.
        If mfs.Master.SeriesKey <> GlobalModule.SeriesKeys.TBILE AndAlso mfs.Master.SeriesKey <> GlobalModule.SeriesKeys.TBDCI Then
            Return isMerged
        End If
        ' A tube whose first downstream item is a Branch is the condition for a merge. Outlets
        ' that are not tubes, or have nothing downstream, return False.
        Dim tube1 As Tube = TryCast(outItem, Tube)
        Dim tube2 As Tube = Nothing
        If tube1 IsNot Nothing AndAlso tube1.OutItems.Count > 0 Then
            Dim b1 As Branch = TryCast(tube1.OutItems(0), Branch)
            If b1 IsNot Nothing Then
                ' The selector's other outlets are searched for a tube leading to the same Branch
                ' object. tube2 ends as that partner, or Nothing when no outlet matches.
                For Each o2 In mfs.OutItems
                    If o2 Is outItem Then Continue For
                    tube2 = TryCast(o2, Tube)
                    If tube2 IsNot Nothing AndAlso tube2.OutItems.Count > 0 Then
                        Dim b2 As Branch = TryCast(tube2.OutItems(0), Branch)
                        If b2 IsNot Nothing AndAlso b2 Is b1 Then
                            Exit For
                        Else
                            tube2 = Nothing
                        End If
                    End If
                Next
                ' Both tubes are located on the selector shape by testing each function point from
                ' index 2 up for a connection. The matching index is cast to
                ' FlowSelectorFunctionPointKeys.
                If tube2 IsNot Nothing Then
                    Dim functionPosition1 = GlobalModule.FlowSelectorFunctionPointKeys.in1
                    Dim functionPosition2 = GlobalModule.FlowSelectorFunctionPointKeys.in1
                    ' Both positions start at in1, and the search stops once both have been found
                    ' at an index above 1.
                    For i As Integer = 2 To DirectCast(mfs.Shape, Belnedex.DrawingObjects.SdoShape).FunctionPoints.Count - 1
                        If tube1.CheckConnection(DirectCast(mfs.Shape, Belnedex.DrawingObjects.SdoShape).FunctionPoints(i).Location) Then
                            functionPosition1 = CType(i, GlobalModule.FlowSelectorFunctionPointKeys)
                        End If
                        If tube2.CheckConnection(DirectCast(mfs.Shape, Belnedex.DrawingObjects.SdoShape).FunctionPoints(i).Location) Then
                            functionPosition2 = CType(i, GlobalModule.FlowSelectorFunctionPointKeys)
                        End If
                        If functionPosition1 > 1 AndAlso functionPosition2 > 1 Then
                            Exit For
                        End If
                    Next
                    ' A merge needs the two tubes on one adjacent pair of outlet ports: out1/out2,
                    ' out3/out4 and so on up to out11/out12. Any other placement leaves the result
                    ' False.
                    Select Case True
                        Case functionPosition1 = GlobalModule.FlowSelectorFunctionPointKeys.out1 AndAlso functionPosition2 = GlobalModule.FlowSelectorFunctionPointKeys.out2
                            isMerged = True
                        Case functionPosition1 = GlobalModule.FlowSelectorFunctionPointKeys.out3 AndAlso functionPosition2 = GlobalModule.FlowSelectorFunctionPointKeys.out4
                            isMerged = True
                        Case functionPosition1 = GlobalModule.FlowSelectorFunctionPointKeys.out5 AndAlso functionPosition2 = GlobalModule.FlowSelectorFunctionPointKeys.out6
                            isMerged = True
                        Case functionPosition1 = GlobalModule.FlowSelectorFunctionPointKeys.out7 AndAlso functionPosition2 = GlobalModule.FlowSelectorFunctionPointKeys.out8
                            isMerged = True
                        Case functionPosition1 = GlobalModule.FlowSelectorFunctionPointKeys.out9 AndAlso functionPosition2 = GlobalModule.FlowSelectorFunctionPointKeys.out10
                            isMerged = True
                        Case functionPosition1 = GlobalModule.FlowSelectorFunctionPointKeys.out11 AndAlso functionPosition2 = GlobalModule.FlowSelectorFunctionPointKeys.out12
                            isMerged = True
                        ' When outItem sits on the even port of a pair and its partner is on the
                        ' odd port, skip is set. The caller then checks the pair only once, from
                        ' the odd port.
                        Case functionPosition1 = GlobalModule.FlowSelectorFunctionPointKeys.out2 AndAlso functionPosition2 = GlobalModule.FlowSelectorFunctionPointKeys.out1
                            isMerged = True
                            skip = True
                        Case functionPosition1 = GlobalModule.FlowSelectorFunctionPointKeys.out4 AndAlso functionPosition2 = GlobalModule.FlowSelectorFunctionPointKeys.out3
                            isMerged = True
                            skip = True
                        Case functionPosition1 = GlobalModule.FlowSelectorFunctionPointKeys.out6 AndAlso functionPosition2 = GlobalModule.FlowSelectorFunctionPointKeys.out5
                            isMerged = True
                            skip = True
                        Case functionPosition1 = GlobalModule.FlowSelectorFunctionPointKeys.out8 AndAlso functionPosition2 = GlobalModule.FlowSelectorFunctionPointKeys.out7
                            isMerged = True
                            skip = True
                        Case functionPosition1 = GlobalModule.FlowSelectorFunctionPointKeys.out10 AndAlso functionPosition2 = GlobalModule.FlowSelectorFunctionPointKeys.out9
                            isMerged = True
                            skip = True
                        Case functionPosition1 = GlobalModule.FlowSelectorFunctionPointKeys.out12 AndAlso functionPosition2 = GlobalModule.FlowSelectorFunctionPointKeys.out11
                            isMerged = True
                            skip = True
                    End Select

                End If
            End If

        End If
        ' Example: outItem on out4, partner on out3, both feeding one Branch gives True with skip
        ' set. The same tubes reached from out3 give True with skip left False.
        Return isMerged
    End Function

    ''' <summary>
    ''' 室内機最大能力エラー
    ''' </summary>
    Private Sub ErrorCheck_IuMaxCapa()
        ' The check runs only when the system outdoor unit exists and has a MaxIndoorCapCode other
        ' than zero; zero turns it off.
        Dim ouMst As FixedOutdoorUnit = _tubingSystem.GetSystemOuMaster()
        If ouMst IsNot Nothing AndAlso ouMst.MaxIndoorCapCode <> 0D Then
            For Each iu As IndoorUnit In Me._tubingSystem.IndoorUnits
                ' DX kits and units without a master are never compared. Others fail when their
                ' CapacityCode is above the outdoor limit.
                If iu.Master IsNot Nothing AndAlso Not iu.IsDxKit AndAlso iu.Master.CapacityCode > ouMst.MaxIndoorCapCode Then
                    _descStr = Me._langUty.GetString("D0063M0281")
                    With Me._tubingSystem.ErrorLists.Add(ErrorListTypeKeys.SystemError, _descStr, ErrorLevelKeys.Critical, iu)
                        _advStr = Me._langUty.GetString("D0063M0282")
                        _advStr = Me.ReplaceErrorText(_advStr, ouMst.MaxIndoorCapCode.ToString, "", "")
                        .SubMessage = _advStr
                    End With
                    ' Only the first indoor unit over the limit is reported, as one Critical
                    ' system error whose sub-message carries the limit value.
                    Exit For
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' 機種別の組み合わせエラー
    ''' </summary>
    Private Sub ErrorCheck_SpecificUnitCombinations()
        Dim errorKey As Integer = 0
        Dim eqObj As Object = Nothing
        Dim buildRegion As GlobalModule.FirstRegionKeys = GlobalModule.GetBuildRegionKey()
        If errorKey <> 0 Then
            _tubingSystem.ErrorLists.Add(ErrorListTypeKeys.SystemError, Me._descStr, ErrorLevelKeys.Critical, eqObj).SubMessage = Me._advStr
        End If
    End Sub


#End Region

End Class
