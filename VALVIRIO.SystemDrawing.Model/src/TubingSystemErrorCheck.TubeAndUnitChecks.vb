' Scans the tubing system's tubes, risers, indoor units, outdoor units and rooms, and appends
' error, alert and warning entries to _tubingSystem.ErrorLists. The fields _descStr and _advStr
' are reused as scratch for every message: each text comes from _langUty.GetString, gets values
' through ReplaceErrorText, and has amounts shown in display units by _unitSet. The tube and riser
' checks first sort items into SortedLists keyed by Key, then add one summary entry per non-empty
' list, giving the count and the lowest-keyed item. The capacity and room checks add one entry per
' offending unit, kit or room.
Imports System.Text
Imports VALVIRIO.SystemDrawing.Model.GlobalModule.LiquidConnectTubeMarks
Imports VALVIRIO.PipeLengthCalculation
Imports VALVIRIO.SystemDrawing.Model.SystemCheckList.CheckItem
Imports VALVIRIO.SystemDrawing.Model.TubingSystem.Helper
Imports VALVIRIO.SystemDrawing.Model.ErrorListItems
Imports VALVIRIO.SystemDrawing.Model.IndoorUnit
Imports VALVIRIO.SystemDrawing.Model.Piping
Imports VALVIRIO.SystemDrawing.Model.CapacityMasterDefinitions

Imports VALVIRIO.SystemDrawing.Model.GlobalModule.DxInnerMark

''' <summary>
''' System check class.
''' 20130625 Create for CheckSystem function
''' </summary>
Partial Public Class TubingSystemErrorCheck

    ''' <summary>
    ''' Checking piping errors.
    ''' </summary>
    Private Sub Errorcheck_Tube()

        ' Each list is keyed by the tube's Key, so First returns the lowest-keyed tube.
        ' SortedList.Add throws if two tubes share a Key.
        Dim singleConnectTubes As New SortedList(Of Integer, Tube)
        Dim noConnects As New SortedList(Of Integer, Tube)
        Dim loopConnects As New SortedList(Of Integer, Tube)
        Dim lastNotConnects As New SortedList(Of Integer, Tube)
        Dim lengthZeros As New SortedList(Of Integer, Tube)

        ' Each tube goes into at most one list. A loop error wins over no-connection, which wins
        ' over single-connection. Zero length is tested only for tubes with none of these flags,
        ' so a tube flagged both loop and single-connection is counted only in loopConnects.
        For Each tb As Tube In _tubingSystem.Tubes
            If tb.LoopConnectionError Then
                loopConnects.Add(tb.Key, tb)

            ElseIf tb.NoConnectionError Then
                noConnects.Add(tb.Key, tb)

            ElseIf tb.SingleConnectionError Then
                singleConnectTubes.Add(tb.Key, tb)

            Else
                '2014/08/13 Start
                '2015/01/14 START
                If tb.Length = 0D AndAlso tb.IsBetween3FS_TCEUDx = False Then
                    '2015/01/14 END
                    '2014/08/21 Start
                    '2015/01/14 START
                    'ｴﾝﾄﾞｷｬｯﾌﾟ付きは対象外
                    If tb.InItems.Count > 0 AndAlso GlobalModule.GetObjectType(tb.InItems(0)) = ObjectTypeKeys.エンドキャップ Then
                        '何もしない
                    ElseIf tb.OutItems.Count > 0 AndAlso GlobalModule.GetObjectType(tb.OutItems(0)) = ObjectTypeKeys.エンドキャップ Then
                        '何もしない
                    Else
                        ' This collects zero-length tubes only; they are reported further down,
                        ' and only outside Quotation mode.
                        lengthZeros.Add(tb.Key, tb)
                    End If
                    '2015/01/14 END
                    '2014/08/21 End
                    '2014/08/13 End
                End If
            End If
            ' The shape is refreshed for every tube, including tubes that went into no list.
            tb.Shape.Refresh()
        Next

        ' Outdoor-unit connection tubes use <= 0, so negative lengths count as well. These tubes
        ' get no end-cap exemption and have no connection-flag precedence.
        Dim ouConnectTubeLengthZeros As New SortedList(Of Integer, Tube)
        For Each _tube As Tube In _tubingSystem.OuConnectTubes
            If _tube.Length <= 0 Then
                ouConnectTubeLengthZeros.Add(_tube.Key, _tube)
            End If
        Next

        '2013/12/20 Start　大容量の配管は別途クラスで詳細チェック
        If _tubingSystem.isLargePAC Then
            ' Large PAC piping runs its own detailed check here, so any entries it adds come
            ' before the zero-length entries below.
            ErrorCheck_LargePAC_Piping()
        End If
        '2013/12/20 End

        'start 2019/10/07 配管0エラーは配管長0m以外すべての配管の後にチェックする

        'Length0（CH対象）
        '2014/08/13 Start
        If _tubingSystem.OperationMode <> GlobalModule.OperationModeKeys.Quotation Then
            ' This whole zero-length block is skipped in Quotation mode. The connection and loop
            ' checks further down still run in every mode.
            If lengthZeros.Count > 0 Then
                _descStr = _langUty.GetString("D0063M0032")
                ' The count is the first substitution. With 3 zero-length tubes, "3" goes into
                ' D0063M0032, and the alert points at the lowest-keyed of them.
                _descStr = ReplaceErrorText(_descStr, lengthZeros.Count.ToString, "", "")
                _advStr = _langUty.GetString("D0063M0033")

                '2019/10/07 Start
                _tubingSystem.ErrorLists.
                  Add(ErrorListTypeKeys.PipeZero, _descStr, ErrorLevelKeys.Alert, lengthZeros.First.Value).SubMessage = _advStr
                '2019/10/07 End
            End If

            'Length0（CH対象外）
            If ouConnectTubeLengthZeros.Count > 0 Then
                _descStr = _langUty.GetString("D0063M0034")
                ' This uses the same pattern with a separate message pair and the same PipeZero
                ' key. The count comes from the outdoor-unit connection tubes only.
                _descStr = ReplaceErrorText(_descStr, ouConnectTubeLengthZeros.Count.ToString, "", "")
                _advStr = _langUty.GetString("D0063M0035")

                '2019/10/07 Start
                _tubingSystem.ErrorLists.
                    Add(ErrorListTypeKeys.PipeZero, _descStr, ErrorLevelKeys.Alert, ouConnectTubeLengthZeros.First.Value).SubMessage = _advStr
                '2019/10/07 End
            End If
            '2014/08/13 End

            'DxKit内部配管の長さ0
            Dim dxZeroCount As Integer = 0
            ' This remembers the first DX kit, in IndoorUnits order, that has any inner tube of
            ' exactly zero length. dxZeroCount counts kits, not tubes: two kits where one has
            ' three zero tubes gives 1.
            Dim dxZeroIu As IndoorUnit = Nothing
            For Each iu As IndoorUnit In _tubingSystem.IndoorUnits
                If iu.IsDxKit Then
                    If iu.DxDetailTubes.Values.Where(Function(innerTube) innerTube.Length = 0D).Any Then
                        dxZeroCount += 1
                        If dxZeroIu Is Nothing Then
                            dxZeroIu = iu
                        End If
                    End If
                End If
            Next
            ' The count is not inserted into the message, and only the first affected kit is
            ' referenced by the alert. dxZeroIu is always set whenever the count is positive.
            If dxZeroCount > 0 AndAlso dxZeroIu IsNot Nothing Then
                _descStr = _langUty.GetString("D0063M0277")
                _advStr = _langUty.GetString("D0063M0278")
                _tubingSystem.ErrorLists.
                    Add(ErrorListTypeKeys.PipeZero, _descStr, ErrorLevelKeys.Alert, dxZeroIu).SubMessage = _advStr
            End If
        End If
        'End 2019/10/07 配管0エラーは配管長0m以外すべての配管の後にチェックする

        'コネクトエラー（CH対象）
        If singleConnectTubes.Count > 0 Then
            ' Single-connection and no-connection tubes share one message pair but use different
            ' keys, PipeConnect1 and PipeConnect2. Both are Critical.
            _descStr = _langUty.GetString("D0063M0036")
            _descStr = ReplaceErrorText(_descStr, singleConnectTubes.Count.ToString, "", "")
            _advStr = _langUty.GetString("D0063M0037")
            _tubingSystem.ErrorLists.
              Add(ErrorListTypeKeys.PipeConnect1, _descStr, ErrorLevelKeys.Critical, singleConnectTubes.First.Value).SubMessage = _advStr
        End If

        'コネクトエラー（CH対象外）
        If noConnects.Count > 0 Then
            _descStr = _langUty.GetString("D0063M0036")
            _descStr = ReplaceErrorText(_descStr, noConnects.Count.ToString, "", "")
            _advStr = _langUty.GetString("D0063M0037")
            _tubingSystem.ErrorLists.
              Add(ErrorListTypeKeys.PipeConnect2, _descStr, ErrorLevelKeys.Critical, noConnects.First.Value).SubMessage = _advStr
        End If

        'コネクトエラー（ループ）
        If loopConnects.Count > 0 Then
            ' Loop errors use their own message pair and the PipeLoop key. They are Critical like
            ' the connection errors.
            _descStr = _langUty.GetString("D0063M0038")
            _descStr = ReplaceErrorText(_descStr, loopConnects.Count.ToString, "", "")
            _advStr = _langUty.GetString("D0063M0039")
            _tubingSystem.ErrorLists.
              Add(ErrorListTypeKeys.PipeLoop, _descStr, ErrorLevelKeys.Critical, loopConnects.First.Value).SubMessage = _advStr
        End If

    End Sub
    ''' <summary>
    ''' チェック対象の結果:位置情報.室内(CH対象外)機器～ヘッダ間距離最大がリミットを超えた場合にエラーを異常とする_ワーニングを追加
    ''' 1 リファレンス取得
    ''' 2 リミット比較
    ''' 3 メッセージ置換
    ''' 4 追加
    ''' </summary>
    Private Sub WarningChk_FarthestLength()

        ' The warning is raised only when the check item is found. When the key is absent, nothing
        ' is added.
        Dim item As SystemCheckList.CheckItem

        '1 リファレンス取得
        item = New SystemCheckList.CheckItem
        If _results.GetItemByItemKey(SystemCheckKeys.最遠配管長_実長, item) Then
            ' A warning needs three things: the item is not already an error, a non-zero warning
            ' limit exists, and the value is strictly above that limit. With limit 90, a value of
            ' 95 warns and a value of 90 does not. A limit of 0 turns the check off.
            If item.IsError = False AndAlso item.WarnigLimit <> 0 AndAlso
                    item.Value > item.WarnigLimit Then
                '3 メッセージ置換
                _descStr = item.ItemText
                ' The limit, not the measured value, is formatted with its unit text for the
                ' advice message. The description reuses the check item's own ItemText.
                Dim unit As String = _unitSet.BaseUnitToUnitWithUnitText(PhysicalUnitType.Length, item.WarnigLimit, False, False)
                _advStr = ReplaceErrorText(_langUty.GetString("D0063M0371"), unit, "", "")

                '4 追加
                _tubingSystem.ErrorLists.Add(ErrorListTypeKeys.SystemError, _descStr,
                                             ErrorLevelKeys.Warning, Nothing).SubMessage = _advStr
            Else
                ' Leaving here has the same effect as falling through to End Sub.
                Exit Sub
            End If
        End If

    End Sub

    ''' <summary>
    ''' Check riser error.
    ''' </summary>
    Private Sub Errorcheck_Riser()

        ' Only risers whose IsTube is True are checked. No-connection is tested before
        ' single-connection, so a riser goes into at most one list.
        Dim singleConnectTubes As New SortedList(Of Integer, Riser)
        Dim noConnects As New SortedList(Of Integer, Riser)
        ''---series3_Rsにおけるライザー配管もチェック対象とする_2017/12/6
        For Each _riser As Riser In _tubingSystem.Risers
            If _riser.IsTube Then
                If _riser.NoConnectionError Then
                    noConnects.Add(_riser.Key, _riser)
                ElseIf _riser.SingleConnectionError Then
                    singleConnectTubes.Add(_riser.Key, _riser)
                End If
            End If
        Next
        ' These use the same texts and keys as the tube connection errors, but at Warning level
        ' rather than Critical.
        If singleConnectTubes.Count > 0 Then
            _descStr = _langUty.GetString("D0063M0036")
            _descStr = ReplaceErrorText(_descStr, singleConnectTubes.Count.ToString, "", "")
            _advStr = _langUty.GetString("D0063M0037")
            _tubingSystem.ErrorLists.
                  Add(ErrorListTypeKeys.PipeConnect1, _descStr, ErrorLevelKeys.Warning, singleConnectTubes.First.Value).SubMessage = _advStr
        End If
        If noConnects.Count > 0 Then
            _descStr = _langUty.GetString("D0063M0036")
            _descStr = ReplaceErrorText(_descStr, noConnects.Count.ToString, "", "")
            _advStr = _langUty.GetString("D0063M0037")
            _tubingSystem.ErrorLists.
              Add(ErrorListTypeKeys.PipeConnect2, _descStr, ErrorLevelKeys.Warning, noConnects.First.Value).SubMessage = _advStr
        End If

    End Sub

    ''' <summary>
    ''' IUに関するエラーチェック
    ''' </summary>
    ''' <remarks>
    ''' Check Error
    ''' 冷房処理熱量不足
    ''' 除湿処理熱量不足 
    ''' 暖房処理熱量不足
    ''' 
    ''' 20130603 チェック項目が不足していたため追加
    ''' 20150729 Changed for Dxcut sensible
    ''' </remarks>
    Private Sub Errorcheck_Iu()

        ' Units without a Room are checked against their own required cooling, sensible and
        ' heating capacity. Units assigned to a room get only the DX-cut sensible check, because
        ' room totals are compared in Errorcheck_RoomLoad.
        For Each iu As IndoorUnit In _tubingSystem.IndoorUnits

            If iu.Room Is Nothing Then

                ' The cooling error takes precedence over the DX-cut sensible error. Both use
                ' RequireCool and D0063M0040, so each unit gets at most one cooling entry here.
                If iu.CoolingError Then
                    '冷房処理熱量不足
                    _descStr = _langUty.GetString("D0063M0040")
                    _advStr = _langUty.GetString("D0063M0041")
                    ' The corrected capacity fills the first placeholder and the required capacity
                    ' the second, both in display units.
                    _advStr = ReplaceErrorText(_advStr, _
                                     _unitSet.BaseUnitToUnitWithUnitText(PhysicalUnitType.Capacity, iu.CorrectedCooling, False, False), _
                                     _unitSet.BaseUnitToUnitWithUnitText(PhysicalUnitType.Capacity, iu.RequiredCooling, False, False), "")
                    _tubingSystem.ErrorLists.
                        Add(ErrorListTypeKeys.RequireCool, _descStr, ErrorLevelKeys.Critical, iu).SubMessage = _advStr
                    'Dxutube
                ElseIf iu.DcutSensibleRequiredCoolingError Then
                    '顕熱処理熱量不足

                    _descStr = _langUty.GetString("D0063M0040")
                    _advStr = _langUty.GetString("D0063M0477")

                    ' The DX-cut sensible minimum and maximum fill the two placeholders of
                    ' D0063M0477.
                    Dim dxCutRequiredCoolingMin As Decimal = iu.DcutSensibleRequiredCoolingMin
                    Dim dxCutRequiredCoolingMax As Decimal = iu.DcutSensibleRequiredCoolingMax

                    _advStr = ReplaceErrorText(_advStr, _
                                     _unitSet.BaseUnitToUnitWithUnitText(PhysicalUnitType.Capacity, dxCutRequiredCoolingMin, False, False), _
                                     _unitSet.BaseUnitToUnitWithUnitText(PhysicalUnitType.Capacity, dxCutRequiredCoolingMax, False, False), "")
                    _tubingSystem.ErrorLists.
                        Add(ErrorListTypeKeys.RequireCool, _descStr, ErrorLevelKeys.Critical, iu).SubMessage = _advStr

                End If

                ' The sensible check is independent of the cooling branch, so a unit can get both
                ' a RequireCool entry and a RequireSens entry.
                If iu.SensibleError Then
                    '除湿処理熱量不足
                    _descStr = _langUty.GetString("D0063M0042")
                    _advStr = _langUty.GetString("D0063M0043")
                    _advStr = ReplaceErrorText(_advStr, _
                                     _unitSet.BaseUnitToUnitWithUnitText(PhysicalUnitType.Capacity, iu.CorrectedSensible, False, False), _
                                     _unitSet.BaseUnitToUnitWithUnitText(PhysicalUnitType.Capacity, iu.RequiredSensible, False, False), "")
                    _tubingSystem.ErrorLists.
                        Add(ErrorListTypeKeys.RequireSens, _descStr, ErrorLevelKeys.Critical, iu).SubMessage = _advStr
                End If

                ' The heating shortfall is not checked at all when CheckCoolOnly returns True for
                ' the unit.
                If CheckCoolOnly(iu) = False Then

                    If iu.HeatingError Then

                        '暖房処理熱量不足
                        _descStr = _langUty.GetString("D0063M0044")
                        _advStr = _langUty.GetString("D0063M0045")
                        _advStr = ReplaceErrorText(_advStr, _
                                         _unitSet.BaseUnitToUnitWithUnitText(PhysicalUnitType.Capacity, iu.CorrectedHeating, False, False), _
                                         _unitSet.BaseUnitToUnitWithUnitText(PhysicalUnitType.Capacity, iu.RequiredHeating, False, False), "")
                        _tubingSystem.ErrorLists.
                            Add(ErrorListTypeKeys.RequireHeat, _descStr, ErrorLevelKeys.Critical, iu).SubMessage = _advStr

                    End If

                End If

            Else
                'Dxutube
                If iu.DcutSensibleRequiredCoolingError Then
                    '顕熱処理熱量不足

                    _descStr = _langUty.GetString("D0063M0040")
                    _advStr = _langUty.GetString("D0063M0477")

                    ' This is the same DX-cut sensible message as the roomless branch. For
                    ' room-assigned units it is the only per-unit capacity entry.
                    Dim dxCutRequiredCoolingMin As Decimal = iu.DcutSensibleRequiredCoolingMin
                    Dim dxCutRequiredCoolingMax As Decimal = iu.DcutSensibleRequiredCoolingMax

                    _advStr = ReplaceErrorText(_advStr, _
                                     _unitSet.BaseUnitToUnitWithUnitText(PhysicalUnitType.Capacity, dxCutRequiredCoolingMin, False, False), _
                                     _unitSet.BaseUnitToUnitWithUnitText(PhysicalUnitType.Capacity, dxCutRequiredCoolingMax, False, False), "")
                    _tubingSystem.ErrorLists.
                        Add(ErrorListTypeKeys.RequireCool, _descStr, ErrorLevelKeys.Critical, iu).SubMessage = _advStr

                End If

            End If
        Next
        'Dxによる能力比較が部屋だけの場合、室内機の選定リストが無く全てIUに対する容量不足のエラーが出てしまう。


        'U型の場合、MasterIU以外のMasterDivisionでエラーを設定する
        If _tubingSystem.SystemDivision IsNot Nothing AndAlso _tubingSystem.SystemDivision.IsUtypeSystem OrElse _tubingSystem.IsSMMS_Infinity_Standard Then

            ' AndAlso binds tighter than OrElse in the condition above, so
            ' IsSMMS_Infinity_Standard alone is enough to enter this block, even when
            ' SystemDivision is Nothing.
            Dim IUs As IEnumerable(Of IndoorUnit) = _tubingSystem.IndoorUnits.Where(Function(iu) iu.MasterDivision IsNot Nothing AndAlso iu.MasterDivision.TypeEnum = GlobalModule.FixedDivisionTypeKeys.MasterIU)

            ' The error fires only when some units, but not all, carry the MasterIU division. With
            ' 4 units of which 1 is MasterIU, one Critical entry lists the divisions of the
            ' others.
            If IUs.Any AndAlso IUs.Count < _tubingSystem.IndoorUnits.Count Then
                _descStr = _langUty.GetString("D0063M0190")
                _advStr = IUs.First.MasterDivision.TypeName + " " + _langUty.GetString("D0063M0191") + " "

                ' Distinct non-MasterIU divisions are gathered using List.Contains. Units whose
                ' MasterDivision is Nothing count toward the shortfall above but add no name here.
                Dim dvList As New List(Of FixedIndoorUnitDivision)
                For Each iu As IndoorUnit In _tubingSystem.IndoorUnits
                    If iu.MasterDivision IsNot Nothing AndAlso iu.MasterDivision.TypeEnum <> GlobalModule.FixedDivisionTypeKeys.MasterIU AndAlso dvList.Contains(iu.MasterDivision) = False Then
                        dvList.Add(iu.MasterDivision)
                    End If
                Next

                ' The division names are joined in Order sequence. Divisions A (order 2) and B
                ' (order 1) produce "B, A.".
                Dim odr = dvList.OrderBy(Function(param) param.Order)

                For Each dv As FixedIndoorUnitDivision In odr
                    _advStr &= dv.TypeName

                    ' The Is comparison is by reference against the last element of the sorted
                    ' sequence. If no division was collected, nothing follows the trailing space.
                    If dv Is odr.Last Then
                        _advStr &= "."
                    Else
                        _advStr &= ", "
                    End If
                Next

                _tubingSystem.ErrorLists.
                    Add(ErrorListTypeKeys.SystemError, _descStr, ErrorLevelKeys.Critical, Nothing).SubMessage = _advStr
            End If
        End If

        Dim dxTubeError As Boolean
        Dim tubeCheckValue As Decimal
        Dim tubeCheckTarget As Double

        ' Only DX kits of type TCC are checked for over-long inner tubes.
        Dim IUKits As IEnumerable(Of IndoorUnit) = _tubingSystem.IndoorUnits.Where(Function(iu) iu.IsDxKit = True AndAlso iu.DxType = DxIFType.TCC)

        If IUKits.Any Then
            For Each kit As IndoorUnit In IUKits

                dxTubeError = False
                tubeCheckValue = 0

                ' The limit is 10 in base length units, and the flag and value are reset for each
                ' kit.
                tubeCheckTarget = 10

                ' Only the listed TCC1–TCC4 inner-tube marks are tested. The first one over the
                ' limit stops the scan, so with lengths 8, 12 and 15 in key order, 12 is reported.
                For Each detailKey As GlobalModule.DxInnerMark In kit.DxDetailTubes.Keys
                    Select Case detailKey
                        'TCC1
                        Case TCC1_AhuToKit,
                             TCC2_AhuToBranch,
                             TCC2_GasConnect_Kit1,
                             TCC2_GasConnect_Kit2,
                             TCC3_BranchToAhu1,
                             TCC3_BranchToAhu2,
                             TCC3_GasConnect_Kit1,
                             TCC3_GasConnect_Kit2,
                             TCC4_GasBranchUpToAhu1,
                             TCC4_GasBranchUpToBranchDown,
                             TCC4_GasBranchDownToAhu2,
                             TCC4_GasBranchDownToAhu3,
                             TCC4_GasConnect_Kit1,
                             TCC4_GasConnect_Kit2,
                             TCC4_GasConnect_Kit3

                            ' The comparison is strictly greater, so a tube of exactly 10 passes.
                            If CType(kit.DxDetailTubes(detailKey), IndoorUnit.DxInnerTube).Length > tubeCheckTarget Then
                                dxTubeError = True
                                tubeCheckValue = CType(kit.DxDetailTubes(detailKey), IndoorUnit.DxInnerTube).Length
                                Exit For
                            End If
                    End Select

                Next

                'mainline種類追加後に対応
                If dxTubeError Then
                    _descStr = _langUty.GetString("D0063M0316")
                    ' The entry is created first and its SubMessage is filled in afterward. The
                    ' advice text shows the offending length followed by the limit.
                    Dim errorApply As ErrorListItem = _tubingSystem.ErrorLists.
                         Add(ErrorListTypeKeys.SystemError, _descStr, ErrorLevelKeys.Critical, kit)
                    Dim tubeValueStr As String = _unitSet.BaseUnitToUnitWithUnitText(PhysicalUnitType.Length, tubeCheckValue, False, False)
                    Dim tubeTargetStr As String = _unitSet.BaseUnitToUnitWithUnitText(PhysicalUnitType.Length, CDec(tubeCheckTarget), False, False)
                    _unitSet.GetUnitText(PhysicalUnitType.Length, False)
                    _advStr = ReplaceErrorText(_langUty.GetString("D0063M0317"), tubeValueStr, tubeTargetStr, "")
                    errorApply.SubMessage = _advStr
                End If

            Next
        End If
    End Sub

    ''' <summary>
    ''' Check Error of OU.
    ''' </summary>
    Private Sub Errorcheck_Ou()

        '20190829 Changed
        ' SMMS - u A, F type OUcapacity over error check
        ' Max Capacity 48Hp  > then error
        ' 48Hp is max capacity OU
        ' Module count >= 3 > error
        ' SMMS- u A,F type Error Checklist
        ' OU_Capacity,Module count 
        ' 1, > 48 , >=3 Error   

        'Max OuCapacityは親機能力

        If _tubingSystem.isUtypeAllFresh OrElse _tubingSystem.isAPtypeAllFresh Then

            ' For all-fresh U-type or AP-type systems, it is an error when the total capacity code
            ' exceeds MaxOuCapacitySMMSuAFA or the outdoor-unit count exceeds MaxOuCountSMMSuAFA.
            ' Both limits are written into the advice.
            If MaxOuCapacitySMMSuAFA < _tubingSystem.OutdoorUnitTotalCapacityCode OrElse
               _tubingSystem.OutdoorUnits.Count > MaxOuCountSMMSuAFA _
               Then
                _descStr = _langUty.GetString("D0063M0376")
                _advStr = _langUty.GetString("D0063M0377")
                _advStr = ReplaceErrorText(_advStr, MaxOuCapacitySMMSuAFA.ToString, MaxOuCountSMMSuAFA.ToString, "")
                _tubingSystem.ErrorLists.
                  Add(ErrorListTypeKeys.SystemError, _descStr, ErrorLevelKeys.Critical, Nothing).SubMessage = _advStr
            End If
        End If

        If _tubingSystem.isUtypeAllFresh_SMMSinfinity Then
            ' The Infinity all-fresh variant has its own capacity limit and a fixed maximum of 2
            ' outdoor units. The advice text is filled the same way.
            If MaxOuCapa_SMMSinfinitAFA < _tubingSystem.OutdoorUnitTotalCapacityCode OrElse
               _tubingSystem.OutdoorUnits.Count > 2 _
               Then
                _descStr = _langUty.GetString("D0063M0376")
                _advStr = _langUty.GetString("D0063M0377")
                _advStr = ReplaceErrorText(_advStr, MaxOuCapa_SMMSinfinitAFA.ToString, "2", "")
                _tubingSystem.ErrorLists.
                  Add(ErrorListTypeKeys.SystemError, _descStr, ErrorLevelKeys.Critical, Nothing).SubMessage = _advStr
            End If
        End If


        If _tubingSystem.IsMixedDxInterFace Then

            ' Mixed DX-interface systems are limited only for the SMMS u and Infinity standard
            ' types.
            If _tubingSystem.IsSMMS_u_Standard OrElse _tubingSystem.IsSMMS_Infinity_Standard Then
                Dim maxCapacity As Integer = MaxOuCapacitySMMSuDxKit
                '2015/04/24 Add Start TCTC追加対応
                If _tubingSystem.DxIfType = DxIFType.TCTC Then
                    ' With a TCTC interface, the allowed total capacity is twice the DX-kit
                    ' constant.
                    maxCapacity = MaxOuCapacitySMMSuDxKit * 2
                End If
                '2015/04/24 Add End
                If maxCapacity < _tubingSystem.OutdoorUnitTotalCapacityCode Then
                    _descStr = _langUty.GetString("D0063M0376")
                    _advStr = _langUty.GetString("D0063M0378")
                    _advStr = ReplaceErrorText(_advStr, maxCapacity.ToString, "", "")
                    _tubingSystem.ErrorLists.
              Add(ErrorListTypeKeys.SystemError, _descStr, ErrorLevelKeys.Critical, Nothing).SubMessage = _advStr
                End If
            End If
        End If


    End Sub

    ''' <summary>
    ''' Check overload of each room.
    ''' </summary>
    Private Sub Errorcheck_RoomLoad()

        ' Systems whose Text is "Ventilators" skip the room-load check entirely.
        If _tubingSystem.Text = "Ventilators" Then Exit Sub

        Dim baseUnitText As String = " " & _unitSet.GetUnitText(PhysicalUnitType.Capacity, False)

        For Each room As Room In _tubingSystem.Rooms

            Dim sumCooling As Decimal = 0
            Dim sumSensible As Decimal = 0
            Dim sumHeating As Decimal = 0
            Dim errIu As IndoorUnit = Nothing

            '2018/02/21以降
            Dim marginRate As Decimal = 1
            ' The margin rate is 1 plus RoomLoadMargin as a fraction: a margin of 10 gives 1.1.
            ' The same value is recomputed for each room.
            marginRate += _tubingSystem.Document.AppConfig.RoomLoadMargin / 100

            For Each iu As IndoorUnit In _tubingSystem.IndoorUnits

                ' Corrected capacities are summed over the units in this room, and errIu is the
                ' first such unit. For LC or RAC systems, only that first unit counts.
                If iu.Room IsNot Nothing AndAlso iu.Room Is room Then
                    If errIu Is Nothing Then errIu = iu

                    sumCooling += iu.CorrectedCooling
                    sumSensible += iu.CorrectedSensible
                    sumHeating += iu.CorrectedHeating

                    If _tubingSystem.IsLC Then
                        Exit For
                    ElseIf _tubingSystem.IsRAC Then
                        Exit For
                    Else
                        'Do Nothing
                    End If
                End If
            Next

            ' All three room-overload entries share this description. Only their keys and advice
            ' texts differ.
            _descStr = _langUty.GetString("D0063M0046")
            '冷房最大容量オーバー
            sumCooling = ConvertValue.Round(sumCooling, 2)
            ' An error is raised when the room's load exceeds the summed capacity. A room with no
            ' units has zero sums and a Nothing errIu, so any positive load gives an entry with no
            ' linked unit.
            If room.LoadCooling > sumCooling Then
                Dim errorApply As ErrorListItem = _tubingSystem.ErrorLists.
                      Add(ErrorListTypeKeys.RoomLoadCool, _descStr, ErrorLevelKeys.Critical, errIu)
                Dim sumCoolingStr As String = _unitSet.BaseUnitToUnitWithUnitText(PhysicalUnitType.Capacity, sumCooling, False, False)
                Dim roomCoolingStr As String = _unitSet.BaseUnitToUnitWithUnitText(PhysicalUnitType.Capacity, room.LoadCooling, False, False)
                _advStr = _langUty.GetString("D0063M0047")
                _advStr = ReplaceErrorText(_advStr, room.RoomName, sumCoolingStr, roomCoolingStr)
                errorApply.SubMessage = _advStr
                '処理熱量にマージンを加味した場合にエラーでないもの
                If ConvertValue.Round(room.LoadCooling / marginRate, 2) < sumCooling Then
                    errorApply.IsNotErrorWithMargin = True
                End If
            End If

            '顕熱最大容量オーバー
            sumSensible = ConvertValue.Round(sumSensible, 2)
            ' Sensible load follows the same rule as cooling, including the margin flag.
            If room.LoadSensible > sumSensible Then
                Dim errorApply As ErrorListItem = _tubingSystem.ErrorLists.
                      Add(ErrorListTypeKeys.RoomLoadSens, _descStr, ErrorLevelKeys.Critical, errIu)
                Dim sumSensibleStr As String = _unitSet.BaseUnitToUnitWithUnitText(PhysicalUnitType.Capacity, sumSensible, False, False)
                Dim roomSensibleStr As String = _unitSet.BaseUnitToUnitWithUnitText(PhysicalUnitType.Capacity, room.LoadSensible, False, False)
                _advStr = _langUty.GetString("D0063M0048")
                _advStr = ReplaceErrorText(_advStr, room.RoomName, sumSensibleStr, roomSensibleStr)
                errorApply.SubMessage = _advStr
                '処理熱量にマージンを加味した場合にエラーでないもの
                If ConvertValue.Round(room.LoadSensible / marginRate, 2) < sumSensible Then
                    errorApply.IsNotErrorWithMargin = True
                End If

            End If

            '暖房最大容量オーバー
            sumHeating = ConvertValue.Round(sumHeating, 2)
            ' Heating load follows the same rule as cooling, including the margin flag.
            If room.LoadHeating > sumHeating Then
                Dim errorApply As ErrorListItem = _tubingSystem.ErrorLists.
                      Add(ErrorListTypeKeys.RoomLoadHeat, _descStr, ErrorLevelKeys.Critical, errIu)
                Dim sumHeatingStr As String = _unitSet.BaseUnitToUnitWithUnitText(PhysicalUnitType.Capacity, sumHeating, False, False)
                Dim roomHeatingStr As String = _unitSet.BaseUnitToUnitWithUnitText(PhysicalUnitType.Capacity, room.LoadHeating, False, False)
                _advStr = _langUty.GetString("D0063M0049")
                _advStr = ReplaceErrorText(_advStr, room.RoomName, sumHeatingStr, roomHeatingStr)
                errorApply.SubMessage = _advStr
                '処理熱量にマージンを加味した場合にエラーでないもの
                If ConvertValue.Round(room.LoadHeating / marginRate, 2) < sumHeating Then
                    errorApply.IsNotErrorWithMargin = True
                End If

            End If
        Next


    End Sub

End Class
