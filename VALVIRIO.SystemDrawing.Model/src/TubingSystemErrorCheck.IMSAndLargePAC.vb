' Adds model checks for IMS and Large PAC tubing systems to TubingSystemErrorCheck: an
' indoor-capacity ratio band check, IMS check-item values and limits, IMS port matching, and Large
' PAC piping and manual-wiring rules. All of them read the shared _tubingSystem. Problems are
' reported either as updates to check items in _results or as entries added to
' _tubingSystem.ErrorLists. Message text is staged in the shared _descStr and _advStr fields
' through _langUty, so each error item must be built right after those fields are set. Many checks
' report only the first problem found and then return, so one call yields at most one error of
' that kind.
Option Strict Off
Option Explicit On

Imports System.Collections.Generic
Imports Belnedex.DrawingObjects

Partial Public Class TubingSystemErrorCheck


#Region "宣言"

#End Region

#Region "IMS専用"

    ''' <summary>
    ''' [HWM専用]ErrorCheck_HWM_IDUCapacityRatioWithoutHWM:HWM(高外気)専用のIduの最大接続容量判定
    ''' </summary>
    ''' <param name="errIu">エラー対象</param>
    ''' <param name="capaIDU">室内機容量(OUT)</param>
    ''' <remarks></remarks>
    Private Sub ErrChk_HWM_IDUCapacityRatioWithoutHWM(ByVal errIu As IndoorUnit, ByRef capaIDU As Decimal)

        ' Without a system or its master outdoor unit there is nothing to compare; capaIDU is left
        ' exactly as the caller passed it.
        If _tubingSystem Is Nothing OrElse _tubingSystem.GetSystemOuMaster Is Nothing Then
            Return
        End If

        ' The Min/Max defaults never reach the comparison: every listed category assigns both
        ' bounds, and any other category returns below before the ratio is computed.
        Dim systemDiv As FixedSystemDivision = _tubingSystem.OutdoorUnits.Typical.MasterDivision
        Dim iupBase As Decimal = Decimal.MinValue
        Dim iupLimit As Decimal = Decimal.MaxValue

        ' All three flags use the same first argument of 15 with different height-difference keys.
        ' Most categories tighten their limit only on the H2 flag, while the SHRM group tightens
        ' on any of the three.
        Dim isHWM5m = _tubingSystem.IsHWMErrorHeightDifference(15, GlobalModule.HWMHeightDifferences.H2)
        Dim isHWM10m = _tubingSystem.IsHWMErrorHeightDifference(15, GlobalModule.HWMHeightDifferences.H4)
        Dim isHWM11m = _tubingSystem.IsHWMErrorHeightDifference(15, GlobalModule.HWMHeightDifferences.H5)
        Dim isHWM As Boolean = isHWM5m OrElse isHWM10m OrElse isHWM11m

        ' The band is expressed as a percentage of the system capacity code. The base is the
        ' lowest allowed ratio and the limit the highest, both chosen per system category.
        Select Case systemDiv.SystemCategoryKey
            Case GlobalModule.SystemTypeKeys.SMMS_e
                iupBase = 50
                If isHWM5m Then
                    iupLimit = 105
                Else
                    iupLimit = 115
                End If

            Case GlobalModule.SystemTypeKeys.SHRM_e, _
                 GlobalModule.SystemTypeKeys.SHRM_Advance_2pipe, _
                 GlobalModule.SystemTypeKeys.SHRM_Advance_3pipe
                iupBase = 50
                If isHWM Then
                    iupLimit = 100
                Else
                    iupLimit = 120
                End If

            Case GlobalModule.SystemTypeKeys.SMMS_u_SystemCategory, _
                 GlobalModule.SystemTypeKeys.SHRM_u, _
                 GlobalModule.SystemTypeKeys.SMMS_u_Classic_SystemCategory, _
                 GlobalModule.SystemTypeKeys.XCT_HeatPump

                ' Only the China build region uses the 65 base. With the outdoor set flag the
                ' upper limit is 110, without it 120; in both cases the H2 flag lowers it to 105.
                If GetBuildRegionKey() = FirstRegionKeys.China Then
                    iupBase = 65
                    If GetOduSetFlag() Then
                        If isHWM5m Then
                            iupLimit = 105
                        Else
                            iupLimit = 110
                        End If
                    Else
                        If isHWM5m Then
                            iupLimit = 105
                        Else
                            iupLimit = 120
                        End If
                    End If
                Else
                    iupBase = 50
                    If isHWM5m Then
                        iupLimit = 105
                    Else
                        iupLimit = 115
                    End If
                End If

            Case GlobalModule.SystemTypeKeys.XCT_Mini2FAN_3ph, GlobalModule.SystemTypeKeys.MiNi_SMMS_e_08_10HP
                iupBase = 80
                iupLimit = 130
            ' SMMS_i uses the same table as the China branch above, whatever the build region.
            Case GlobalModule.SystemTypeKeys.SMMS_i
                iupBase = 65
                If GetOduSetFlag() Then
                    If isHWM5m Then
                        iupLimit = 105
                    Else
                        iupLimit = 110
                    End If
                Else
                    If isHWM5m Then
                        iupLimit = 105
                    Else
                        iupLimit = 120
                    End If
                End If
            Case GlobalModule.SystemTypeKeys.XCT_Mini1FAN, GlobalModule.SystemTypeKeys.MiNi_SMMS, _
                 GlobalModule.SystemTypeKeys.Side_blow_VRF
                iupBase = 80
                iupLimit = 130
            Case GlobalModule.SystemTypeKeys.MiNi_SMMS_R32_2series
                iupBase = 50
                iupLimit = 130
            Case Else
                Return
        End Select

        ' The decimal digits come from the total-capacity-ratio check item. They only affect how
        ' the ratio is rounded down in the error message, not the comparison itself.
        Dim digit = 0
        Dim item As SystemCheckList.CheckItem = Nothing
        If _results.GetItemByItemKey(SystemCheckKeys.Iu_合計容量比, item) Then
            digit = item.DecimalDigits
        End If

        Dim systemCapacityCode As Decimal = _tubingSystem.GetSystemOuMaster.CapacityCode
        ' Indoor units without a shape are left out of the sum.
        Dim iduCapaSum = _tubingSystem.IndoorUnits.Where(Function(iu) Not iu.Shape Is Nothing).Sum(Function(m) m.GetShowCapacity(CapacityCodeKeys.Code))
        Dim iduCapaRatio As Decimal = 0
        ' A zero or negative capacity code leaves the ratio at 0. Because every base is positive,
        ' that case always falls outside the band and reports an error.
        If systemCapacityCode > 0 Then
            iduCapaRatio = iduCapaSum / systemCapacityCode * 100
        End If

        ' Example: an indoor sum of 12 on a capacity code of 10 gives 120. For SMMS_e without the
        ' H2 flag the band is 50 to 115, so this case raises the error.
        If IsBetween(iduCapaRatio, iupBase, iupLimit) Then
            '判定OK
            capaIDU = iduCapaSum
        Else
            ' On failure capaIDU is not written. The message receives the base, the limit and the
            ' rounded-down ratio as its three substitutions.
            SetHWMErrorMessage("", ErrorListTypeKeys.SystemError, ErrorLevelKeys.Critical, errIu, "D0063M0214", "D0063M0215",
                           iupBase.ToString, iupLimit.ToString, ToRoundDown(iduCapaRatio, digit).ToString)
        End If

    End Sub

    ''' <summary>システムチェック項目(IMS専用)取得</summary>
    ''' <param name="target">結果データ</param>
    ''' <param name="itemKey">キー</param>
    ''' <returns>False:制御対象外、または取得失敗</returns>
    ''' <remarks></remarks>
    Private Function GetValueSystemCheck_ForIMS(ByRef target As SystemCheckList.CheckItem, ByVal itemKey As SystemCheckKeys) As Boolean

        Dim oum As FixedOutdoorUnit = _tubingSystem.GetSystemOuMaster()

        ' Each key handled here fills target.Value and returns True. Any other key returns False
        ' and leaves the item untouched, so the caller must fall back to its own handling.
        Select Case itemKey
            Case SystemCheckKeys.総配管長の最大値
                ' Each tube's length is added onto target.Value, so the total starts from whatever
                ' value the item already holds.
                For Each tb As Tube In _tubingSystem.Tubes
                    target.Value += tb.Length
                Next
                Return True
            Case SystemCheckKeys.ユニットごとの最遠配管長
                ' Starting at 0 means a system with no tubes reports 0 as its farthest length.
                Dim maxlen = 0D
                For Each tb As Tube In _tubingSystem.Tubes
                    maxlen = Math.Max(maxlen, tb.Length)
                Next
                target.Value = maxlen
                Return True
            Case SystemCheckKeys.ユニットごとの最短配管長

                ' Decimal.MaxValue marks that no tube was seen. It is turned back into 0 below, so
                ' an empty system reports 0 rather than the sentinel.
                Dim minlen As Decimal = Decimal.MaxValue
                For Each tb As Tube In _tubingSystem.Tubes
                    minlen = Math.Min(minlen, tb.Length)
                Next

                If minlen = Decimal.MaxValue Then
                    minlen = 0
                End If

                target.Value = minlen
                Return True

            Case SystemCheckKeys.追加冷媒量
                ' The same charge calculation serves both refrigerant items; only the Boolean
                ' argument differs, False for this key and True for the next.
                target.Value = _tubingSystem.AdditionalChargeAmount(False)
                Return True

            Case SystemCheckKeys.冷媒量合計
                target.Value = _tubingSystem.AdditionalChargeAmount(True)
                Return True
        End Select

        Return False

    End Function

    ''' <summary>システムチェック項目(IMS専用)判定</summary>
    ''' <remarks></remarks>
    Private Sub SystemCheckByKey_IMS_20000to20001(ByRef target As SystemCheckList.CheckItem, ByVal itemKey As SystemCheckKeys)

        Dim oum As FixedOutdoorUnit
        oum = Nothing

        ' Limits are only taken from the master of a single outdoor unit. With zero or several
        ' outdoor units the sub exits before anything is written back to _results.
        If _tubingSystem.OutdoorUnits.Count = 1 Then
            oum = _tubingSystem.OutdoorUnits.First.Master
        End If

        If oum Is Nothing Then
            Exit Sub
        End If

        Dim isPipeCheck As Boolean = False
        ' The keys with empty branches get no limit and no pipe comparison here. They still reach
        ' the write-back below.
        Select Case itemKey
            Case SystemCheckKeys.Ou_台数
            Case SystemCheckKeys.Iu_接続台数
            Case SystemCheckKeys.Ou_Iu間落差_H1
            Case SystemCheckKeys.Iu間落差_H2
            Case SystemCheckKeys.Ou間落差_H3
            Case SystemCheckKeys.同一FS接続でグループ制御されたIu間落差実長_H4
            Case SystemCheckKeys.追加冷媒量
            Case SystemCheckKeys.冷媒量合計
            Case SystemCheckKeys.総配管長の最大値
                target.Limit = oum.MaxTotalLength
                isPipeCheck = True
            Case SystemCheckKeys.ユニットごとの最遠配管長
                target.Limit = oum.MaxLengthperUnit
                isPipeCheck = True
            ' IsGreater turns the minimum-length item into a lower bound, so the comparison below
            ' flags values that fall short of the limit.
            Case SystemCheckKeys.ユニットごとの最短配管長
                target.Limit = oum.MinLengthperUnit
                target.IsGreater = True
                isPipeCheck = True
            Case SystemCheckKeys.Iu_落差最大値_Ouより上
                target.Limit = oum.MaxHeight
            Case SystemCheckKeys.Iu_落差最小値_Ouより下
                target.Limit = oum.MaxHeight
            Case SystemCheckKeys.限界濃度
                ' The limit density is read from the owning document's properties for the
                ' refrigerant type held in _refrigerantType.
                target.Limit = _tubingSystem.OwnerCollection.Document.Properties.GetLimitDensity(Me._refrigerantType)
        End Select

        If isPipeCheck Then
            ' The comparison only runs when the document's piping-rule check is on and a nonzero
            ' limit was set. Otherwise IsError keeps its previous value.
            If _tubingSystem.Document.IsPipingRuleChecked AndAlso target.Limit <> 0 Then
                'ユニット間配管
                Dim limit As Decimal = target.Limit
                ' Example: a minimum length limit of 3 with a shortest tube of 2 takes the
                ' IsGreater branch, and 2 < 3 marks an error. A maximum total of 100 against 120
                ' takes the last branch and errors because 120 > 100.
                If target.IsLimitMinus Then
                    limit = -1 * limit
                    target.IsError = target.Value < limit
                ElseIf target.IsGreater Then
                    target.IsError = target.Value < limit
                Else
                    target.IsError = target.Value > limit
                End If
            End If

        End If

        ' The item is written back only when _results already holds an entry under its order; no
        ' new entry is ever added.
        If _results.ContainsKey(target.LimitItem.Order) Then
            _results(target.LimitItem.Order) = target
        End If

    End Sub

    ''' <summary>IMS【Ouポート位置】の判定 追加</summary>
    Private Sub ErrorCheck_IMS_TubeConnectPort()

        ' Systems that are not IMS skip the port check entirely.
        If _tubingSystem.IsIMS Then
            For Each tb As Tube In _tubingSystem.Tubes
                ' Tubes at the OU position (on no port) are not compared. For the others, the first out item, if
                ' it is an indoor unit, must have a Key equal to the tube's IMS_Positon.
                If tb.IMS_Positon <> UnitIndex.OU Then
                    Dim errflg As Boolean = False
                    Dim iu As IndoorUnit = Nothing
                    ' A tube with no outgoing items, or whose first outgoing item is not an indoor
                    ' unit, never sets the error flag.
                    If tb.OutItems.Count > 0 Then
                        iu = TryCast(tb.OutItems.Item(0), IndoorUnit)
                        If Not iu Is Nothing Then
                            If iu.Key <> tb.IMS_Positon Then
                                errflg = True
                            End If
                        End If
                    End If

                    ' Only the first mismatched tube is reported, as an Alert attached to that
                    ' tube, because the sub returns straight after adding it.
                    If errflg Then
                        _descStr = _langUty.GetString("D0063M0279")
                        _advStr = _langUty.GetString("D0063M0280")
                        'エラーリストアイテムを生成し、必須の引数をセットする。
                        Dim errItem As ErrorListItem
                        errItem = _tubingSystem.ErrorLists.Add(ErrorListTypeKeys.SystemError _
                                                                , _descStr _
                                                                , ErrorLevelKeys.Alert _
                                                                , tb)
                        'サブメッセージのセット
                        errItem.SubMessage = _advStr
                        'Return より、判定OK
                        Return
                    End If
                End If
            Next
        End If

    End Sub

#End Region

#Region "Large PAC"

    ''' <summary>LARGE PAC Ou指定が必要</summary>
    Public Function CheckLargePACOu(Optional obj As Object = Nothing) As Boolean

        ' Systems that are not Large PAC always pass.
        If Not _tubingSystem.isLargePAC Then
            Return True
        End If

        Dim targetOu As OutdoorUnit = Nothing
        ' An explicit argument takes priority. Otherwise the check uses the tag of the page
        ' selection, but only when exactly one shape is selected. Anything that is not an outdoor
        ' unit leaves the target at Nothing, and the check passes.
        If obj Is Nothing Then
            If _tubingSystem.SdoPage.Selection.Count = 1 Then
                targetOu = TryCast(_tubingSystem.SdoPage.Selection.First.Tag, OutdoorUnit)
            End If
        Else
            targetOu = TryCast(obj, OutdoorUnit)
        End If


        ' An outdoor unit with no outgoing connections fails. A message box is shown to the user
        ' before False is returned, so callers should expect UI from this check.
        If Not targetOu Is Nothing AndAlso targetOu.OutItems.Count = 0 Then
            'メッセージ設定 - メッセージ(大項目)
            Dim text_ = _langUty.GetString("D0063M0030")
            MsgBox(_langUty.GetString("D0063M0031"), MsgBoxStyle.Information, text_)
            Return False
        End If

        Return True

    End Function

    ''' <summary>LARGE PAC配管チェック</summary>
    ''' <remarks></remarks>
    Private Sub ErrorCheck_LargePAC_Piping()

        ' Each entry maps the first unit of a section to the number of that section's outdoor-side
        ' tubes with zero length.
        Dim dicNodoutTube As New Dictionary(Of OutdoorUnit, Integer)
        '0長配管チェック
        For pos As LargePACSysPos = LargePACSysPos.System1 To LargePACSysPos.System3
            '区画存否
            If _tubingSystem.LargePACUnits(pos).Units.Any AndAlso _tubingSystem.LargePACUnits(pos).OuTubes.Any() Then
                Dim OuTubes = _tubingSystem.LargePACUnits(pos).OuTubes.Where(Function(tb) tb.Length = 0)
                If OuTubes.Any Then
                    dicNodoutTube.Add(_tubingSystem.LargePACUnits(pos).Units.First(), OuTubes.Count)
                End If
            End If
        Next

        ' Only one Alert is raised, however many sections have zero-length tubes. It uses the
        ' count and unit of the first section recorded, and that count is substituted into the
        ' description text.
        If dicNodoutTube.Any() Then
            'メッセージ設定 - メッセージ(大項目)
            _descStr = _langUty.GetString("D0063M0034")
            _descStr = ReplaceErrorText(_descStr, dicNodoutTube.Values.First.ToString, "", "")
            _advStr = _langUty.GetString("D0063M0035")

            'エラーリストアイテムを生成し、必須の引数をセットする。
            Dim errItem As ErrorListItem
            errItem = _tubingSystem.ErrorLists.Add(ErrorListTypeKeys.PipeZero _
                                                    , _descStr _
                                                    , ErrorLevelKeys.Alert _
                                                    , dicNodoutTube.Keys.First)
            'サブメッセージのセット
            errItem.SubMessage = _advStr
        End If


        '0接続室内機チェック
        If _tubingSystem.IndoorUnits.Any AndAlso _tubingSystem.IndoorUnits.First.InItems.Count <> _tubingSystem.LargePACDetail.SystemCount Then
            'メッセージ設定 - メッセージ(大項目)
            _descStr = _langUty.GetString("D0063M0030")
            _advStr = _langUty.GetString("D0063M0031")
            '「室内機数(pcs)」が定格台数と異なります。

            'エラーリストアイテムを生成し、必須の引数をセットする。
            Dim errItem As ErrorListItem
            ' A Critical error is raised when the first indoor unit's incoming connection count
            ' differs from the Large PAC system count. The return that follows skips the
            ' outdoor-unit connection check below.
            errItem = _tubingSystem.ErrorLists.Add(ErrorListTypeKeys.SystemError _
                                                    , _descStr _
                                                    , ErrorLevelKeys.Critical _
                                                    , _tubingSystem.IndoorUnits.First)
            'サブメッセージのセット
            errItem.SubMessage = _advStr
            Return
        End If


        '外機あり、未接続の室外機チェック
        For pos As LargePACSysPos = LargePACSysPos.System1 To LargePACSysPos.System3
            '区画存否
            If _tubingSystem.LargePACUnits(pos).Units.Any AndAlso _tubingSystem.LargePACUnits(pos).Units.First.OutItems.Count = 0 Then
                'メッセージ設定 - メッセージ(大項目)
                _descStr = _langUty.GetString("D0063M0030")
                _advStr = _langUty.GetString("D0063M0031")
                'エラーリストアイテムを生成し、必須の引数をセットする。
                Dim errItem As ErrorListItem
                ' The first section whose first unit has no outgoing connections gets a Critical
                ' error on that unit. The return stops the scan, so later sections are not
                ' reported.
                errItem = _tubingSystem.ErrorLists.Add(ErrorListTypeKeys.SystemError _
                                                        , _descStr _
                                                        , ErrorLevelKeys.Critical _
                                                        , _tubingSystem.LargePACUnits(pos).Units.First)
                'サブメッセージのセット
                errItem.SubMessage = _advStr
                Return
            End If
        Next


    End Sub

    ''' <summary>LARGE PAC配線チェック</summary>
    ''' <remarks></remarks>
    Private Sub ErrorCheck_LargePAC_Wiring()

        '手動配線チェック
        If _tubingSystem.SeparateFloorManualWiringFlag Then

            ' Manual wires are the control wires on the active floor whose colour differs from the
            ' U3U4 control-wire colour. The query is lazy and is re-evaluated each time it is
            ' enumerated below.
            Dim manualWires = _tubingSystem.ControlWires.Where(Function(wr)
                                                                   If wr.FloorKey <> _tubingSystem.ActiveFloorKey Then Return False
                                                                   If wr.LineColor.ToArgb().Equals(SpgDrawingConfig.ControlWire_U3U4.ToArgb()) Then Return False

                                                                   Return True
                                                               End Function)


            ' With no manual wires on the floor, an error is still needed if the floor has an
            ' outdoor unit or an indoor unit. Failing that, it is needed when there is more than
            ' one riser, with at least one riser whose first outgoing item is a pipe and at least
            ' one whose first incoming item is a pipe.
            If Not manualWires.Any Then
                Dim isTarget = False
                '室外機がある場合、手動配線「未設定」となっている
                If _tubingSystem.OutdoorUnits.Where(Function(ou) ou.FloorKey = _tubingSystem.ActiveFloorKey).Any Then
                    isTarget = True
                ElseIf _tubingSystem.IndoorUnits.Where(Function(iu) iu.FloorKey = _tubingSystem.ActiveFloorKey).Any Then
                    isTarget = True
                Else
                    Dim hkirs = _tubingSystem.Risers.Where(Function(rs) rs.FloorKey = _tubingSystem.ActiveFloorKey)
                    If hkirs.Any AndAlso hkirs.Count > 1 Then
                        Dim isExitIn As Boolean = False
                        Dim isExitOut As Boolean = False
                        For Each rs In hkirs
                            ' isExitIn is set from a riser's outgoing items and isExitOut from its
                            ' incoming items; both must be found, possibly on different risers.
                            If rs.OutItems.Count > 0 AndAlso GetObjectType(rs.OutItems(0)) = ObjectTypeKeys.配管 Then
                                isExitIn = True
                            End If
                            If rs.InItems.Count > 0 AndAlso GetObjectType(rs.InItems(0)) = ObjectTypeKeys.配管 Then
                                isExitOut = True
                            End If
                        Next
                        If isExitIn AndAlso isExitOut Then
                            isTarget = True
                        End If
                    End If
                End If

                ' The error has no target object, and the return skips every remaining wiring
                ' check.
                If isTarget Then
                    'メッセージ設定 - メッセージ(大項目)
                    _descStr = _langUty.GetString("D0063M0326")
                    'エラーリストアイテムを生成し、必須の引数をセットする。
                    Dim errItem As ErrorListItem
                    errItem = _tubingSystem.ErrorLists.Add(ErrorListTypeKeys.ManualWire _
                                                            , _descStr _
                                                            , ErrorLevelKeys.Critical _
                                                            , Nothing)
                    'サブメッセージのセット
                    _advStr = _langUty.GetString("D0063M0327")
                    errItem.SubMessage = _advStr
                    Return
                End If
            End If

            '複数 → 1対2以上
            If manualWires.Where(Function(cw) cw.InItems.Count = 1 AndAlso cw.OutItems.Count = 2).Any Then
                'メッセージ設定 - メッセージ(大項目)
                _descStr = _langUty.GetString("D0063M0318")
                'エラーリストアイテムを生成し、必須の引数をセットする。
                Dim errItem As ErrorListItem
                ' Wires with one start and exactly two ends produce a single Warning. The advice
                ' text substitutes the value 2 formatted as a length through _unitSet.
                errItem = _tubingSystem.ErrorLists.Add(ErrorListTypeKeys.ManualWire _
                                                        , _descStr _
                                                        , ErrorLevelKeys.Warning _
                                                        , Nothing)
                'サブメッセージのセット
                _advStr = _langUty.GetString("D0063M0319")
                _advStr = ReplaceErrorText(_advStr, _unitSet.BaseUnitToUnitWithUnitText(PhysicalUnitType.Length, 2, True, False), "", "")
                errItem.SubMessage = _advStr
            End If

            '複数 → 3台以上
            Dim errManualWires = manualWires.Where(Function(cw) cw.InItems.Count = 1 AndAlso cw.OutItems.Count > 2)
            If errManualWires.Any Then
                'メッセージ設定 - メッセージ(大項目)
                _descStr = _langUty.GetString("D0063M0320")
                'エラーリストアイテムを生成し、必須の引数をセットする。
                Dim errItem As ErrorListItem
                errItem = _tubingSystem.ErrorLists.Add(ErrorListTypeKeys.ManualWire _
                                                        , _descStr _
                                                        , ErrorLevelKeys.Alert _
                                                        , errManualWires.First)
                'サブメッセージのセット
                _advStr = _langUty.GetString("D0063M0321")
                errItem.SubMessage = _advStr
            End If

            '1対多
            Dim errWires = manualWires.Where(Function(cw) cw.InItems.Count > 1)
            If errWires.Any Then
                'メッセージ設定 - メッセージ(大項目)
                _descStr = _langUty.GetString("D0063M0322")
                'エラーリストアイテムを生成し、必須の引数をセットする。
                Dim errItem As ErrorListItem
                errItem = _tubingSystem.ErrorLists.Add(ErrorListTypeKeys.ManualWire _
                                                        , _descStr _
                                                        , ErrorLevelKeys.Alert _
                                                        , errWires.First)
                'サブメッセージのセット
                _advStr = _langUty.GetString("D0063M0323")
                errItem.SubMessage = _advStr
            Else
                '開始・終端がない場合、エラーチェック
                Dim errWires2 = manualWires.Where(Function(cw) cw.InItems.Count = 0 OrElse cw.OutItems.Count = 0)
                If errWires2.Any Then
                    'メッセージ設定 - メッセージ(大項目)
                    _descStr = _langUty.GetString("D0063M0324")
                    'エラーリストアイテムを生成し、必須の引数をセットする。
                    Dim errItem As ErrorListItem
                    errItem = _tubingSystem.ErrorLists.Add(ErrorListTypeKeys.ManualWire _
                                                            , _descStr _
                                                            , ErrorLevelKeys.Alert _
                                                            , errWires2.First)
                    'サブメッセージのセット
                    _advStr = _langUty.GetString("D0063M0325")
                    errItem.SubMessage = _advStr
                End If
            End If

            ' For each shaped indoor unit on the active floor, the manual wires that belong to it
            ' are counted. That count must equal the number of function points on the unit's
            ' shape.
            For Each hkiu In _tubingSystem.IndoorUnits.Where(Function(item) Not item.Shape Is Nothing AndAlso item.FloorKey = _tubingSystem.ActiveFloorKey)

                Dim isErr As Boolean = True
                Dim firsCount As Integer = 0

                For Each wr In manualWires
                    isErr = True
                    ' A wire counts when its single end is this indoor unit. Otherwise it can
                    ' still count by geometry below.
                    If wr.OutItems.Count = 1 Then
                        Dim iu = TryCast(wr.OutItems(0), IndoorUnit)
                        If Not iu Is Nothing AndAlso hkiu.Key = iu.Key Then
                            firsCount += 1
                            isErr = False
                        End If
                    End If

                    If isErr AndAlso Not wr.Shape Is Nothing Then

                        Dim sdvShape = TryCast(wr.Shape, SdoShape)

                        Dim sp1 = sdvShape.Vertexes.Item(0)
                        Dim sp2 = sdvShape.Vertexes.Item(sdvShape.Vertexes.Count - 1)

                        ' The unit's rectangle is grown by 10 on every side, so a wire counts when
                        ' its first or last vertex lands within that margin of the unit.
                        Dim sdr = New SdoRectRegion(hkiu.Shape.RectRegion)
                        sdr.X1 -= 10
                        sdr.X2 += 10
                        sdr.Y1 -= 10
                        sdr.Y2 += 10

                        If sdr.InPoint(sp1) OrElse sdr.InPoint(sp2) Then
                            firsCount += 1
                        End If
                    End If

                Next

                ' Example: a unit with two function points, one wire ending on it and another wire
                ' whose last vertex lies 5 outside its rectangle gives a count of 2, which passes.
                ' A missing or extra wire fails, and the first failing unit gets a Critical error
                ' before the sub returns.
                If hkiu.Shape.FunctionPoints.Count <> firsCount Then
                    'メッセージ設定 - メッセージ(大項目)
                    _descStr = _langUty.GetString("D0063M0326")
                    'エラーリストアイテムを生成し、必須の引数をセットする。
                    Dim errItem As ErrorListItem
                    errItem = _tubingSystem.ErrorLists.Add(ErrorListTypeKeys.ManualWire _
                                                            , _descStr _
                                                            , ErrorLevelKeys.Critical _
                                                            , hkiu)
                    'サブメッセージのセット
                    _advStr = _langUty.GetString("D0063M0327")
                    errItem.SubMessage = _advStr
                    'Return より、判定OK
                    Return
                End If
            Next

        End If

    End Sub

#End Region

End Class
