' Computes the measured value for one system check item of the tubing system and writes it into
' the ByRef CheckItem. When a check does not apply to the current layout, it removes the item from
' `_results` instead. Series-specific helpers get the first chance to handle the key: LC/RAC, IMS
' and large PAC, then HWM, then the FS-hidden-setting handler. Only keys none of them claim reach
' the generic Select Case. That Select reads the shared `_tubingSystem` state (outdoor and indoor
' units, tubes, flow selectors, risers, rooms) and uses `_tubingSystem.Connection` to walk the
' pipe graph up or down between units for real or equivalent lengths.
Imports VALVIRIO.SystemDrawing.Model.GlobalModule
Imports ST.Common.Extensions.ToStringExtensions
Imports ST.Models.PmvKeys

Partial Public Class TubingSystemErrorCheck

    ''' <summary>
    ''' 出荷判定チェックのための詳細情報を取得する.
    ''' </summary>
    ''' <param name="target">チェック結果</param>
    ''' <param name="itemKey">チェックタイプ</param>
    Private Sub GetValueSystemCheck(ByRef target As SystemCheckList.CheckItem, ByVal itemKey As SystemCheckKeys)


        ' Select Case True takes the first case whose flag is True. The LC/RAC and IMS helpers
        ' return True only when they have handled the key; otherwise control falls through to the
        ' generic code below. Large PAC always exits after its helper, so the generic code never
        ' runs for that series.
        Select Case True
            Case _tubingSystem.IsLC, _tubingSystem.IsRAC
                If Me.GetValueSystemCheck_ForLC(target, itemKey) Then Exit Sub
            Case _tubingSystem.IsIMS
                If Me.GetValueSystemCheck_ForIMS(target, itemKey) Then Exit Sub
            Case _tubingSystem.isLargePAC
                GetValueSystemCheck_ForLargePAC(target, itemKey)
                Exit Sub
        End Select

        ' The HWM helper runs for every system that was not exited above, and it runs before the
        ' outdoor-unit lookup. When it returns True, the method ends and leaves the generic cases
        ' unused.
        If Me.GetValueSystemCheck_ForHWM(target, itemKey) Then Exit Sub

        ' Every generic case below sits behind this lookup, even cases that never read outUnit.
        ' Without a master outdoor unit, the target is left exactly as it came in.
        Dim outUnit As FixedOutdoorUnit = _tubingSystem.GetSystemOuMaster()
        If outUnit Is Nothing Then
            Exit Sub
        End If

        Dim fsCheckItem1 As SystemCheckList.CheckItem = Nothing
        _results.GetItemByItemKey(1034, fsCheckItem1)
        Dim fsCheckItem2 As SystemCheckList.CheckItem = Nothing
        _results.GetItemByItemKey(1035, fsCheckItem2)

        'fs情報を表示しない計算書を出力する
        '  FS情報を表示しない計算書出力の設定が必要.
        '  対象帳票：STシリーズ、PURYシリーズ(※PMVも含む)、ELGPシリーズ、RAC、LC、MiNi7、HWM、すべて外調
        '  上記以外の帳票に関しては以前と同じように、FS情報を表示する.
        '
        '  ただし、未選定FS、IDUと該当FSへの接続が見た目一致しない場合以外の、配管図上のFS、本体図上のFSと
        '  それに伴う関連メッセージ(冷媒量など)は表示しない
        If Me.GetValueSystemCheck_FSInfoHiddenSetting(target, itemKey) Then Exit Sub

        ' Each case does one of three things: assigns target.Value (some also set Identifier or
        ' IsLimitMinus), accumulates onto it, or removes the item from `_results` by its
        ' LimitItem.Order so it is not judged. Nothing follows this Select, so Exit Sub and Exit
        ' Select have the same effect in every case.
        Select Case itemKey
            Case SystemCheckKeys.Ou_台数
                target.Value = _tubingSystem.OutdoorUnits.Count
            Case SystemCheckKeys.Iu_接続台数
                ' The connected indoor count comes from ControlBoardCount(False), not from
                ' IndoorUnits.Count, so the two can differ.
                target.Value = _tubingSystem.ControlBoardCount(False)
            Case SystemCheckKeys.Ou_馬力合計
                ' The 馬力合計 key and the 容量コード合計 key further down both report the master outdoor
                ' unit's CapacityCode.
                target.Value = outUnit.CapacityCode
            Case SystemCheckKeys.Ou_冷房合計_kW
                ' The set outdoor unit takes priority over the first outdoor unit's master. If
                ' neither exists, target.Value is not touched.
                If _tubingSystem.SetOutdoorUnit IsNot Nothing Then
                    target.Value = _tubingSystem.SetOutdoorUnit.CoolCapacity
                ElseIf _tubingSystem.OutdoorUnits.Count > 0 Then
                    target.Value = _tubingSystem.OutdoorUnits.First().Master.CoolCapacity
                End If
            Case SystemCheckKeys.Ou_暖房合計_kW
                If _tubingSystem.SetOutdoorUnit IsNot Nothing Then
                    ' The UseHeatMax switch is passed to HeatCapacity for both sources, so the
                    ' reported heating capacity follows the same setting either way.
                    target.Value = _tubingSystem.SetOutdoorUnit.HeatCapacity(_tubingSystem.UseHeatMax)
                ElseIf _tubingSystem.OutdoorUnits.Count > 0 Then
                    target.Value = _tubingSystem.OutdoorUnits.First().Master.HeatCapacity(_tubingSystem.UseHeatMax)
                End If
            Case SystemCheckKeys.Iu_冷房定格合計_kW
                ' The rated totals come from GetTotalInDoorUnitCapacity by kind. The corrected
                ' totals are summed unit by unit from CorrectedCooling and CorrectedHeating.
                target.Value = _tubingSystem.GetTotalInDoorUnitCapacity(TubingSystem.GetCapacityKinds.冷房kW)
            Case SystemCheckKeys.Iu_冷房補正合計_kW
                ' This uses += rather than assignment, so whatever target.Value holds on entry
                ' becomes the base of the sum.
                For Each iu As IndoorUnit In _tubingSystem.IndoorUnits
                    target.Value += iu.CorrectedCooling
                Next
            Case SystemCheckKeys.Iu_暖房定格合計_kW
                target.Value = _tubingSystem.GetTotalInDoorUnitCapacity(TubingSystem.GetCapacityKinds.暖房Kw)
            Case SystemCheckKeys.Iu_暖房補正合計_kW
                For Each iu As IndoorUnit In _tubingSystem.IndoorUnits
                    target.Value += iu.CorrectedHeating
                Next
            Case SystemCheckKeys.Iu_容量コード合計
                target.Value = _tubingSystem.GetTotalInDoorUnitCapacity(TubingSystem.GetCapacityKinds.相当馬力)
            Case SystemCheckKeys.Ou_容量コード合計
                target.Value = outUnit.CapacityCode
            Case SystemCheckKeys.室内外容量比
                ' The cooling capacity ratio is scaled by 100, so a ratio of 1.05 is stored as
                ' 105. The 日本用 HP key below gets the identical value.
                target.Value = _tubingSystem.CapacityRatio(GlobalModule.CoolHeatKeys.冷房) * 100
            Case SystemCheckKeys.CapacityRatio_HP_日本用
                target.Value = _tubingSystem.CapacityRatio(GlobalModule.CoolHeatKeys.冷房) * 100
            Case SystemCheckKeys.CapacityRatio_Rank_日本用
                ' Only indoor units whose CapacityRatioTargetKey is not NONE add their master's
                ' CapacityRank. The others are filtered out before the loop.
                For Each iu As IndoorUnit In _tubingSystem.IndoorUnits.Where(Function(unit) unit.GetCapacityRatioTargetKey <> FixedIndoorUnit.CapacityRatioTargetKey.NONE)
                    target.Value += iu.Master(False).CapacityRank
                Next
            ' All four keys on this case receive the same liquid-pipe total. It is built from
            ' drawn tubes, outdoor connect tubes, vertical tubes, flex-air piping and DX kit
            ' piping, each added onto target.Value.
            Case SystemCheckKeys.液管総延長_実長, SystemCheckKeys.MiNi7用_液管総延実長_最大, SystemCheckKeys.MiNi7用_液管総延実長_最小, SystemCheckKeys.液管総延長_実長_上下限制限
                For Each tubeItem As Tube In _tubingSystem.Tubes
                    ' The IsEditable test does not depend on the tube. Either every drawn tube is
                    ' added or none is. Example: drawn tubes 10 and 5, outdoor connect 2, vertical
                    ' 3 give 20 when editable and 5 when not.
                    If _tubingSystem.IsEditable Then
                        target.Value += tubeItem.Length
                    End If
                Next
                For Each tubeItem As Tube In _tubingSystem.OuConnectTubes
                    target.Value += tubeItem.Length
                Next
                For Each tubeItem As Tube In _tubingSystem.VerticalTubes
                    target.Value += tubeItem.Length
                Next
                ' In the FlexAir divisions, the flex-air piping inside each indoor unit
                ' is added to the total.
                Select Case _tubingSystem.SystemDivisionKey
                    Case SystemDivisionKeys.FLEXAIR_GHP, SystemDivisionKeys.FLEXAIR_XHP, SystemDivisionKeys.FLEXAIR_XHP_R410Hq
                        For Each iu As IndoorUnit In _tubingSystem.IndoorUnits
                            target.Value += iu.GetFlexAirTubeTotalLength()
                        Next
                End Select

                ' Only DX kit indoor units of type TCC or TCTC add their internal tube total.
                ' Other DX types and ordinary indoor units add nothing here.
                If _tubingSystem.IndoorUnits.Where(Function(iu As IndoorUnit) iu.IsDxKit AndAlso (iu.DxType = GlobalModule.DxIFType.TCC OrElse iu.DxType = GlobalModule.DxIFType.TCTC)).Any Then
                    For Each indoor In _tubingSystem.IndoorUnits.Where(Function(iu As IndoorUnit) iu.IsDxKit AndAlso (iu.DxType = GlobalModule.DxIFType.TCC OrElse iu.DxType = GlobalModule.DxIFType.TCTC))
                        target.Value += indoor.GetDxKitTubeTotalLength()
                    Next
                End If

            Case SystemCheckKeys.最遠配管長_実長, SystemCheckKeys.最遠配管長_実長_上下限制限
                ' The farthest real length is the outdoor-side farthest length, plus the longest
                ' indoor path up to the main tube (including flex-air piping), plus the main tube
                ' itself. Example: 5 + max(20, 32) + 10 = 47.
                Dim lengthOu As Decimal = _tubingSystem.Connection.GetOutdoorUnitFarthestLength(False)
                ' The outdoor length is computed before this guard, but nothing is written when
                ' there is no main tube.
                If _tubingSystem.MainTube Is Nothing Then Exit Sub
                Dim lengthIU As Decimal = 0
                For Each indoor In _tubingSystem.IndoorUnits
                    Dim lengthTemp As Decimal = _tubingSystem.Connection.GetTopConnectedTubeLength(indoor, _tubingSystem.MainTube, False, Nothing)
                    lengthTemp += indoor.GetFlexAirTubeFarthestLength(_tubingSystem.Document, False, 0D)
                    ' lengthIU starts at 0, so with no indoor units only the outdoor and main tube
                    ' lengths make up the result.
                    lengthIU = Math.Max(lengthIU, lengthTemp)
                Next
                target.Value = lengthOu + lengthIU + _tubingSystem.MainTube.Length

            Case SystemCheckKeys.最遠配管長_相当長
                ' This mirrors the real-length case, but every call passes True for equivalent
                ' length. Flex-air piping uses the system's EquivalentLengthRatio, and the main
                ' tube contributes its EquivalentLength.
                Dim lengthOu As Decimal = _tubingSystem.Connection.GetOutdoorUnitFarthestLength(True)
                If _tubingSystem.MainTube Is Nothing Then Exit Sub
                Dim lengthIU As Decimal = 0
                For Each indoor In _tubingSystem.IndoorUnits
                    Dim lengthTemp As Decimal = _tubingSystem.Connection.GetTopConnectedTubeLength(indoor, _tubingSystem.MainTube, True, Nothing)
                    lengthTemp += indoor.GetFlexAirTubeFarthestLength(_tubingSystem.Document, True, _tubingSystem.EquivalentLengthRatio)
                    lengthIU = Math.Max(lengthIU, lengthTemp)
                Next
                target.Value = lengthOu + lengthIU + _tubingSystem.MainTube.EquivalentLength
            Case SystemCheckKeys.第一分岐後の最遠実長, SystemCheckKeys.第一分岐後の最遠相当長Li
                ' checkTemporaryLiq is True only for the Li key. It is passed as the
                ' equivalent-length flag in every call below, so the other key measures real
                ' lengths.
                Dim checkTemporaryLiq As Boolean = (itemKey = SystemCheckKeys.第一分岐後の最遠相当長Li)
                If _tubingSystem.MainTube Is Nothing Then Exit Sub
                Dim branch As Object = Nothing
                Dim indoorSmall As IndoorUnit = Nothing

                ' A first branch is looked for only when the main tube feeds exactly one item.
                ' With zero or several items, branch stays Nothing and the case exits at the
                ' branch check without a value.
                If _tubingSystem.MainTube.OutItems.Count = 1 Then
                    ' When the system has floors and a Building floor structure, the branch is
                    ' searched downward from the main tube's item. Otherwise the item's object
                    ' type decides, as below.
                    If _tubingSystem.Floors.Any() AndAlso _tubingSystem.FloorStructure = FloorStructureKey.Building Then
                        branch = _tubingSystem.Connection.FindLowerFirstBranch(_tubingSystem.MainTube.OutItems(0), Nothing)
                    Else
                        Select Case GetObjectType(_tubingSystem.MainTube.OutItems(0))
                            ' A トリプル leaves branch Nothing. The indoor-unit fallback below then
                            ' finds no indoor unit either, so this case ends with no value.
                            Case ObjectTypeKeys.トリプル
                            Case ObjectTypeKeys.分岐菅, ObjectTypeKeys.ヘッダー
                                branch = _tubingSystem.MainTube.OutItems(0)
                            Case ObjectTypeKeys.電磁弁
                                ' A multi FS is itself treated as the branch. A single FS is
                                ' looked through only one level: its first out item must be a Tube
                                ' whose first downstream item is a 分岐菅 or ヘッダー.
                                Dim fs As FlowSelector = DirectCast(_tubingSystem.MainTube.OutItems(0), FlowSelector)
                                ' This Exit Select leaves only the inner object-type Select. The
                                ' indoor-unit fallback below still runs.
                                If fs.Master Is Nothing Then Exit Select
                                If fs.Master.IsMulti Then
                                    branch = _tubingSystem.MainTube.OutItems(0)
                                ElseIf fs.OutItems.Count > 0 AndAlso TypeOf fs.OutItems(0) Is Tube Then
                                    Dim tube2 As Tube = DirectCast(fs.OutItems(0), Tube)
                                    If tube2.OutItems.Count > 0 Then
                                        Select Case GetObjectType(tube2.OutItems(0))
                                            Case ObjectTypeKeys.分岐菅, ObjectTypeKeys.ヘッダー
                                                branch = tube2.OutItems(0)
                                        End Select
                                    End If
                                End If
                            Case ObjectTypeKeys.シャットオフバルブ
                                ' A shutoff valve is looked through the same way as a single FS:
                                ' one tube, then a 分岐菅 or ヘッダー.
                                Dim sv As ShutoffValve = DirectCast(_tubingSystem.MainTube.OutItems(0), ShutoffValve)
                                If sv.OutItems.Count > 0 AndAlso TypeOf (sv.OutItems(0)) Is Tube Then
                                    Dim tube2 As Tube = DirectCast(sv.OutItems(0), Tube)
                                    If tube2.OutItems.Count > 0 Then
                                        Select Case GetObjectType(tube2.OutItems(0))
                                            Case ObjectTypeKeys.分岐菅, ObjectTypeKeys.ヘッダー
                                                branch = tube2.OutItems(0)
                                        End Select
                                    End If
                                End If
                        End Select
                    End If

                    ' With no branch, the main tube may feed an indoor unit directly. A flex-air
                    ' stand reports its own farthest flex-air length. A TCC multi or TCTC DX kit
                    ' reports its DX length, which overwrites the flex-air value if both apply.
                    ' The Exit Sub that follows keeps whichever was set.
                    If branch Is Nothing Then 'firstConnect is IU
                        indoorSmall = TryCast(_tubingSystem.MainTube.OutItems(0), IndoorUnit)
                        If (indoorSmall IsNot Nothing) AndAlso indoorSmall.IsFlexAirStand Then
                            target.Value = indoorSmall.GetFlexAirTubeFarthestLength(_tubingSystem.Document, checkTemporaryLiq, _tubingSystem.EquivalentLengthRatio)
                        End If
                        If (indoorSmall IsNot Nothing) AndAlso (indoorSmall.IsDxKitTccMultiUnit OrElse indoorSmall.DxType = GlobalModule.DxIFType.TCTC) Then
                            target.Value = indoorSmall.GetDxKitTubeFarthestLength(checkTemporaryLiq, _tubingSystem.EquivalentLengthRatio)
                        End If
                    End If
                End If

                If branch Is Nothing Then Exit Sub

                Dim length As Decimal = 0
                For Each indoor In _tubingSystem.IndoorUnits
                    ' From the found branch, each indoor unit's path up to the branch plus its
                    ' flex-air piping is measured, and the largest wins. Example: paths 12 and 18
                    ' plus flex-air 0 and 4 give 22.
                    Dim lengthTemp As Decimal = _tubingSystem.Connection.GetTopConnectedTubeLength(indoor, branch, checkTemporaryLiq, Nothing)
                    lengthTemp += indoor.GetFlexAirTubeFarthestLength(_tubingSystem.Document, checkTemporaryLiq, _tubingSystem.EquivalentLengthRatio)
                    length = Math.Max(length, lengthTemp)
                Next
                target.Value = length
            Case SystemCheckKeys.室外機間の最遠相当長LO
                ' Only the outdoor-side part of the farthest length is reported here, always as
                ' equivalent length.
                target.Value = _tubingSystem.Connection.GetOutdoorUnitFarthestLength(True)
            Case SystemCheckKeys.メイン配管最大実長
                If _tubingSystem.MainTube Is Nothing Then Exit Sub
                ' Both main tube keys measure through GetMainTubeLength from the main tube, real
                ' for the 実長 key and equivalent for the 相当長 key. Nothing is written without a main
                ' tube.
                target.Value = _tubingSystem.Connection.GetMainTubeLength(_tubingSystem.MainTube, False, Nothing, Nothing)
            Case SystemCheckKeys.メイン配管最大相当長
                If _tubingSystem.MainTube Is Nothing Then Exit Sub
                target.Value = _tubingSystem.Connection.GetMainTubeLength(_tubingSystem.MainTube, True, Nothing, Nothing)
            Case SystemCheckKeys.末端分岐から室内ユニットまでの最大実長
                ' With a single indoor unit, its flex-air farthest indoor length is used, replaced
                ' by the DX kit length for TCC multi or TCTC kits. With no indoor units, neither
                ' branch writes anything.
                If _tubingSystem.IndoorUnits.Count = 1 Then
                    target.Value = _tubingSystem.IndoorUnits.First.GetFlexAirFarthestIndoorLength(_tubingSystem.Document)
                    If (_tubingSystem.IndoorUnits.First.IsDxKit) AndAlso (_tubingSystem.IndoorUnits.First.IsDxKitTccMultiUnit OrElse _tubingSystem.IndoorUnits.First.DxType = GlobalModule.DxIFType.TCTC) Then
                        target.Value = _tubingSystem.IndoorUnits.First.GetDxKitFarthestIndoorLength()
                    End If
                Else
                    If _tubingSystem.IndoorUnits.Count > 1 Then
                        Dim bottomIds As New List(Of IndoorUnit)
                        ' Indoor units below any flow selector whose master SeriesKey is 4 are
                        ' collected here. They are excluded from the up-until-branch measurement
                        ' below.
                        For Each fs As FlowSelector In _tubingSystem.FlowSelectors
                            If fs.Master IsNot Nothing Then
                                If fs.Master.SeriesKey = 4 Then
                                    bottomIds.AddRange(_tubingSystem.Connection.GetBottomConnectedIndoorUnits(fs, Nothing))
                                End If
                            End If
                        Next
                        Dim maxLength As Decimal = 0
                        For Each indoor In _tubingSystem.IndoorUnits
                            ' Flex-air stands are checked first, so they are measured by their own
                            ' method even when they sit below a SeriesKey 4 selector.
                            If indoor.IsFlexAirStand Then
                                maxLength = Math.Max(maxLength, indoor.GetFlexAirFarthestIndoorLength(_tubingSystem.Document))
                            ElseIf Not bottomIds.Contains(indoor) Then
                                Dim keyAndLength As Dictionary(Of ObjectTypeKeys, List(Of Integer)) = New Dictionary(Of ObjectTypeKeys, List(Of Integer))
                                ' GetUpUntilBranchLength walks up from the unit and fills
                                ' keyAndLength with the keys of the objects it passed, grouped by
                                ' object type. The 電磁弁 entry therefore lists the flow selectors on
                                ' the way.
                                Dim length As Decimal = _tubingSystem.Connection.GetUpUntilBranchLength(indoor, False, keyAndLength)

                                Dim isFSOK = False
                                If keyAndLength.ContainsKey(ObjectTypeKeys.電磁弁) Then

                                    ' A path through flow selectors counts as soon as any one of
                                    ' them is a known selector with a master of SeriesKey 1, 3 or
                                    ' 5. A path with no flow selector always counts.
                                    For Each ky As Integer In keyAndLength(ObjectTypeKeys.電磁弁)
                                        If _tubingSystem.FlowSelectors.Contains(ky) AndAlso _tubingSystem.FlowSelectors(ky).Master IsNot Nothing Then
                                            If _tubingSystem.FlowSelectors(ky).Master.SeriesKey = 3 OrElse
                                                  _tubingSystem.FlowSelectors(ky).Master.SeriesKey = 1 OrElse
                                                  _tubingSystem.FlowSelectors(ky).Master.SeriesKey = 5 Then
                                                isFSOK = True
                                            End If
                                        End If
                                    Next
                                Else
                                    isFSOK = True
                                End If
                                If isFSOK Then
                                    maxLength = Math.Max(maxLength, length)
                                End If
                            End If
                        Next

                        ' maxLength starts at 0, so if no path qualifies the reported value is 0.
                        target.Value = maxLength
                    End If
                End If

            Case SystemCheckKeys.シングルFSユニットから分岐後のFS_室内ユニット最大相当長
                ' Only single (non-multi) selectors of SeriesKey 1, 3 or 5 that feed two or more
                ' indoor units are measured.
                For Each fs As FlowSelector In _tubingSystem.FlowSelectors
                    If fs.Master IsNot Nothing Then
                        If Not fs.Master.IsMulti Then
                            If fs.Master.SeriesKey = 3 OrElse
                                  fs.Master.SeriesKey = 1 OrElse
                                  fs.Master.SeriesKey = 5 Then
                                Dim ius As List(Of IndoorUnit) = _tubingSystem.Connection.GetBottomConnectedIndoorUnits(fs, Nothing)
                                If ius.Count > 1 Then
                                    For Each iu As IndoorUnit In ius

                                        Dim length As Decimal = 0
                                        If fs.GetInTube() IsNot Nothing Then
                                            ' Each unit's equivalent length is taken up to the
                                            ' unit or accessory above the selector's inlet tube,
                                            ' not up to the selector. A selector without an inlet
                                            ' tube contributes 0. Results are folded into
                                            ' target.Value with Math.Max, so the entry value is a
                                            ' floor.
                                            length = _tubingSystem.Connection.GetTopConnectedTubeLength(iu, _tubingSystem.Connection.GetUpperObjectUnitOrAccessory(fs.GetInTube(), Nothing), True, Nothing)
                                        End If
                                        target.Value = Math.Max(target.Value, length)
                                    Next
                                End If
                            End If
                        End If
                    End If
                Next

            Case SystemCheckKeys.FSユニット3シリーズ_Iu間の最大実長, SystemCheckKeys.FSユニット_室内機間最大実長
                Dim length As Decimal = 0
                ' Single selectors of SeriesKey 3 or 5 are measured as the real length from each
                ' indoor unit up to the selector. The result is 0 when none exist.
                For Each fs As FlowSelector In _tubingSystem.FlowSelectors
                    If fs.Master IsNot Nothing Then
                        If Not fs.Master.IsMulti Then
                            If fs.Master.SeriesKey = 3 OrElse fs.Master.SeriesKey = 5 Then
                                For Each iu As IndoorUnit In _tubingSystem.Connection.GetBottomConnectedIndoorUnits(fs, Nothing)
                                    length = Math.Max(length, _tubingSystem.Connection.GetTopConnectedTubeLength(iu, fs, False, Nothing))
                                Next
                            End If
                        End If
                    End If
                Next
                target.Value = length
            Case SystemCheckKeys.FSユニット4シリーズ_Iu間の最大実長
                Dim length As Decimal = 0
                For Each fs As FlowSelector In _tubingSystem.FlowSelectors
                    ' For single SeriesKey 4 selectors, the length is measured downward from the
                    ' selector, real length, and the largest is kept.
                    If fs.Master IsNot Nothing AndAlso fs.Master.SeriesKey = 4 AndAlso Not fs.Master.IsMulti Then
                        For Each iu As IndoorUnit In _tubingSystem.Connection.GetBottomConnectedIndoorUnits(fs, Nothing)
                            length = Math.Max(length, _tubingSystem.Connection.GetBottomConnectedTubeLength(fs, False, Nothing, Nothing))
                        Next
                    End If
                Next
                target.Value = length
            Case SystemCheckKeys.FSユニットUシリーズ_Iu間の最大実長

                ' FS線接続が必要なマルチFSユニット、もしくはシングルFSユニットの場合、ポート分岐管からIUまでの配管長
                ' 単個FSユニットの場合、IUの接続管の中で最も下にある管から次のIUの接続管までの長さ
                Dim length As Decimal = 0
                For Each fs As FlowSelector In _tubingSystem.FlowSelectors
                    If fs.Master IsNot Nothing Then
                        If fs.Master.SeriesKey = 1 OrElse fs.Master.SeriesKey = 5 Then
                            ' Multi selectors are measured per port downward from each out item.
                            ' Single selectors are measured per indoor unit upward to the
                            ' selector. Both count only for SeriesKey 1 or 5.
                            If fs.Master.IsMulti Then
                                For Each rootDownerObject In fs.OutItems
                                    Dim tempLength As Decimal = _tubingSystem.Connection.GetBottomConnectedTubeLength(rootDownerObject, False, Nothing, Nothing)
                                    length = Math.Max(length, tempLength)
                                Next
                            Else
                                For Each iu As IndoorUnit In _tubingSystem.Connection.GetBottomConnectedIndoorUnits(fs, Nothing)
                                    length = Math.Max(length, _tubingSystem.Connection.GetTopConnectedTubeLength(iu, fs, False, Nothing))
                                Next
                            End If
                        End If
                    End If
                Next
                target.Value = length
            Case SystemCheckKeys.MFS_1台配下の総配管実長_4port, SystemCheckKeys.MFS配下の総配管長_4port
                ' Only multi selectors with four ports are considered. If none exist, the item is
                ' removed from the results.
                Dim fss As IEnumerable(Of FlowSelector) = _tubingSystem.FlowSelectors.Where(Function(fs As FlowSelector) fs.Master IsNot Nothing AndAlso fs.Master.IsMulti AndAlso fs.Master.BranchCount = 4)
                If fss.Any() Then
                    Dim length As Decimal = 0
                    ' connects is shared by all selectors in this case. A merged tube already
                    ' counted is skipped if it later shows up as an out item of any selector.
                    Dim connects As New List(Of Tube)
                    For Each fs As FlowSelector In fss
                        Dim lengthTemp As Decimal = 0
                        For Each downerObject In fs.OutItems
                            Dim downerTube As Tube = TryCast(downerObject, Tube)
                            If downerTube Is Nothing OrElse Not connects.Contains(downerTube) Then
                                Dim templength As Decimal = _tubingSystem.Connection.GetBottomConnectedTubeLength(downerObject, False, Nothing, Nothing)
                                ' CheckPortMerged returns the tube joining this port to another
                                ' port, or Nothing. That tube's length is added once and
                                ' remembered. Example: port A 8 merged with tube B of length 2
                                ' gives 10, B itself is skipped, and port C adds 6, for a selector
                                ' total of 16.
                                Dim tempTube2 As Tube = Me.CheckPortMerged(fs, downerObject)
                                If tempTube2 IsNot Nothing Then
                                    templength += tempTube2.Length
                                    connects.Add(tempTube2)
                                End If
                                lengthTemp += templength
                            End If
                        Next
                        ' Each selector's per-port sum is compared, and the largest total among
                        ' the selectors is reported.
                        length = Math.Max(length, lengthTemp)
                    Next
                    target.Value = length
                Else
                    _results.Remove(target.LimitItem.Order)
                End If
            Case SystemCheckKeys.MFS_1台配下の総配管実長_8_12port, SystemCheckKeys.MFS配下の総配管長_8_12port
                ' This matches the four-port case, but for multi selectors with 8 or 12 ports.
                Dim fss As IEnumerable(Of FlowSelector) = _tubingSystem.FlowSelectors.Where(Function(fs As FlowSelector) fs.Master IsNot Nothing AndAlso fs.Master.IsMulti AndAlso (fs.Master.BranchCount = 8 OrElse fs.Master.BranchCount = 12))
                If fss.Any() Then
                    Dim length As Decimal = 0
                    Dim connects As New List(Of Tube)
                    For Each fs As FlowSelector In fss
                        Dim lengthTemp As Decimal = 0
                        For Each downerObject In fs.OutItems
                            Dim downerTube As Tube = TryCast(downerObject, Tube)
                            If downerTube Is Nothing OrElse Not connects.Contains(downerTube) Then
                                Dim templength As Decimal = _tubingSystem.Connection.GetBottomConnectedTubeLength(downerObject, False, Nothing, Nothing)
                                Dim temp As Tube = CheckPortMerged(fs, downerObject)
                                If temp IsNot Nothing Then
                                    templength += temp.Length
                                    connects.Add(temp)
                                End If
                                lengthTemp += templength
                            End If
                        Next
                        length = Math.Max(length, lengthTemp)
                    Next
                    target.Value = length
                Else
                    _results.Remove(target.LimitItem.Order)
                End If
            Case SystemCheckKeys.MFS_1portあたりの最小配管実長, SystemCheckKeys.MFS配下の最短配管長
                ' All multi selectors are considered. The shortest indoor path per port is looked
                ' for, and minLength starts at Decimal.MaxValue as an empty marker.
                Dim fss As IEnumerable(Of FlowSelector) = _tubingSystem.FlowSelectors.Where(Function(fs As FlowSelector) fs.Master IsNot Nothing AndAlso fs.Master.IsMulti)
                If fss.Any() Then
                    Dim minLength As Decimal = Decimal.MaxValue
                    Dim connects As New List(Of Tube)
                    For Each fs As FlowSelector In fss
                        For Each downerObject In fs.OutItems
                            Dim downerTube As Tube = TryCast(downerObject, Tube)
                            If downerTube Is Nothing OrElse Not connects.Contains(downerTube) Then
                                Dim lengthTemp As Decimal = 0
                                Dim bottoms As List(Of IndoorUnit) = _tubingSystem.Connection.GetBottomConnectedIndoorUnits(downerObject, Nothing)
                                Dim temp As Tube = CheckPortMerged(fs, downerObject)
                                'IUが1台の時(IU直結の時)は近い方の最短距離を出す
                                'もし、2ヶ所以上つながっている場合は遠い方の最短距離を出す
                                '例：①-②-④-③　①でポートを分けている場合は④の最短距離は②-④-③で出す。
                                For Each i As IndoorUnit In bottoms
                                    If temp IsNot Nothing Then '問題なく対象ポート配下の場合
                                        If bottoms.Count = 1 Then
                                            lengthTemp = _tubingSystem.Connection.GetBottomConnectedTubeLength(downerObject, False, i, Nothing)
                                            lengthTemp += temp.Length
                                        Else
                                            lengthTemp = _tubingSystem.Connection.GetTopConnectedTubeLength(i, fs, False, Nothing)
                                            ' With a merged port feeding several indoor units, the
                                            ' shorter of the port item and the merged tube is
                                            ' added. For example, port 3 against merged tube 5
                                            ' adds 3.
                                            lengthTemp += If(downerObject.Length < temp.Length, downerObject.Length, temp.Length)
                                        End If
                                    Else '別ポートがドッキングされている場合
                                        ' Without a merged tube, the path is measured from the
                                        ' indoor unit up to the port item, and the port item's own
                                        ' length is added.
                                        lengthTemp = _tubingSystem.Connection.GetTopConnectedTubeLength(i, downerObject, False, Nothing)
                                        lengthTemp += downerObject.Length
                                    End If
                                    minLength = Math.Min(minLength, lengthTemp)
                                Next
                                If temp IsNot Nothing Then
                                    connects.Add(temp)
                                End If
                            End If
                        Next
                    Next
                    ' If no indoor unit was found under any port, the empty marker becomes 0
                    ' instead of Decimal.MaxValue.
                    If minLength = Decimal.MaxValue Then minLength = 0
                    target.Value = minLength
                Else
                    _results.Remove(target.LimitItem.Order)
                End If
            Case SystemCheckKeys.分岐管_FSユニット4シリーズ間の最遠相当長
                Dim length As Decimal = 0
                For Each tubeItem As Tube In _tubingSystem.Tubes
                    ' Only tubes with exactly one inlet and one outlet are examined. The upstream
                    ' side must be a 分岐菅 or 立ち管, and the downstream side must be a single
                    ' SeriesKey 4 selector. The equivalent length between the two is kept if
                    ' largest.
                    If tubeItem.InItems.Count = 1 AndAlso tubeItem.OutItems.Count = 1 Then
                        Dim inObject As Object = _tubingSystem.Connection.GetUpperObjectUnitOrAccessory(tubeItem, Nothing)
                        Dim outObject As Object = _tubingSystem.Connection.GetDownerObjectUnitOrAccessory(tubeItem, Nothing)
                        Dim inType As ObjectTypeKeys = GetObjectType(inObject)
                        Dim outType As ObjectTypeKeys = GetObjectType(outObject)
                        If inType = ObjectTypeKeys.分岐菅 OrElse inType = ObjectTypeKeys.立ち管 Then
                            If outType = ObjectTypeKeys.電磁弁 Then
                                Dim fs As FlowSelector = DirectCast(outObject, FlowSelector)
                                If fs.Master IsNot Nothing AndAlso fs.Master.SeriesKey = 4 AndAlso Not fs.Master.IsMulti Then
                                    length = Math.Max(length, _tubingSystem.Connection.GetTopConnectedTubeLength(outObject, inObject, True, Nothing))
                                End If
                            End If
                        End If
                    End If
                Next
                target.Value = length
            Case SystemCheckKeys.マルチポートFS_Iu最大実長
                ' FS線接続が必要なマルチFSユニットにおいて、ユニットのポートに接続されているIUの中で、
                ' ポート分岐管からIUまでの配管長が最も長いもの
                ' ※ポート分岐管が2箇所になっているもの(D20950)は次へ進む
                For Each fs As FlowSelector In _tubingSystem.FlowSelectors
                    ' Here connects is created per selector, so a merged tube is skipped only
                    ' within the same multi selector, unlike the MFS cases above.
                    If fs.Master IsNot Nothing AndAlso fs.Master.IsMulti Then
                        Dim connects As New List(Of Tube)
                        For Each portDownerObject In fs.OutItems
                            Dim portTube As Tube = TryCast(portDownerObject, Tube)
                            If portTube Is Nothing OrElse Not connects.Contains(portTube) Then
                                Dim length As Decimal = _tubingSystem.Connection.GetBottomConnectedTubeLength(portDownerObject, False, Nothing, Nothing)
                                Dim temp = Me.CheckPortMerged(fs, portDownerObject)
                                If temp IsNot Nothing Then
                                    length += temp.Length
                                    connects.Add(temp)
                                End If
                                ' Each port's downward real length plus any merged tube length is
                                ' folded into target.Value with Math.Max.
                                target.Value = Math.Max(target.Value, length)
                            End If
                        Next
                    End If
                Next
            Case SystemCheckKeys.Ou_接続配管_最大相当長

                Dim length As Decimal = 0
                ' With zero or one outdoor unit, this case exits without a value. Otherwise the
                ' largest equivalent length among the outdoor units' connect tubes is reported.
                If _tubingSystem.OutdoorUnits.Count <= 1 Then
                    Exit Sub
                End If

                For Each ou As OutdoorUnit In _tubingSystem.OutdoorUnits
                    Dim tempTube As Tube = ou.GetConnectTube()
                    If tempTube IsNot Nothing Then
                        length = Math.Max(length, tempTube.EquivalentLength)
                    End If
                Next

                target.Value = length

            Case SystemCheckKeys.分岐部間の最大相当長

                Dim length As Decimal = 0
                For Each tubeItem As Tube In _tubingSystem.Tubes
                    ' The main tube is skipped. Each other tube with one inlet and one outlet is
                    ' judged by the unit or accessory directly above and below it.
                    If Not tubeItem.IsMainTube Then
                        If tubeItem.InItems.Count = 1 AndAlso tubeItem.OutItems.Count = 1 Then
                            Dim inObject As Object = _tubingSystem.Connection.GetUpperObjectUnitOrAccessory(tubeItem, Nothing)
                            Dim outObject As Object = _tubingSystem.Connection.GetDownerObjectUnitOrAccessory(tubeItem, Nothing)
                            Dim inType As ObjectTypeKeys = GetObjectType(inObject)
                            Dim outType As ObjectTypeKeys = GetObjectType(outObject)
                            Dim isUpFlag As Boolean = False
                            Dim isDownFlag As Boolean = False

                            ''上流部オブジェクト種類分岐
                            Select Case inType
                                ' An upstream flow selector qualifies only when its master is
                                ' multi.
                                Case ObjectTypeKeys.電磁弁
                                    Dim fs As FlowSelector = DirectCast(inObject, FlowSelector)
                                    If fs.Master IsNot Nothing Then
                                        If fs.Master.IsMulti Then
                                            isUpFlag = True
                                        End If
                                    End If
                                Case ObjectTypeKeys.分岐菅, ObjectTypeKeys.ヘッダー, ObjectTypeKeys.立ち管
                                    isUpFlag = True
                                ' An upstream shutoff valve is looked through to the object above
                                ' its first inlet tube. If that object is a branch, header or 立ち管,
                                ' the measurement starts from it instead of the valve.
                                Case ObjectTypeKeys.シャットオフバルブ
                                    Dim sv As ShutoffValve = DirectCast(inObject, ShutoffValve)
                                    If sv.InItems.Count > 0 Then
                                        If TypeOf sv.InItems(0) Is Tube Then
                                            Dim inSvUpperObject As Object = _tubingSystem.Connection.GetUpperObjectUnitOrAccessory(sv.InItems(0), Nothing)
                                            Dim inSvUpperObjectTypeKey As ObjectTypeKeys = GetObjectType(inSvUpperObject)
                                            Select Case inSvUpperObjectTypeKey
                                                Case ObjectTypeKeys.分岐菅, ObjectTypeKeys.ヘッダー, ObjectTypeKeys.立ち管
                                                    inObject = inSvUpperObject
                                                    isUpFlag = True
                                                Case Else
                                                    'do nothing
                                            End Select
                                        End If
                                    End If
                                Case ObjectTypeKeys.トリプル
                                    'do nothing
                            End Select
                            If isUpFlag Then
                                ''下流部オブジェクト種類分岐
                                Select Case outType
                                    ' A downstream TCC multi DX kit qualifies. Its tube becomes
                                    ' the end point, so the length runs to the tube rather than to
                                    ' the indoor unit.
                                    Case ObjectTypeKeys.室内機
                                        Dim iu As IndoorUnit = DirectCast(outObject, IndoorUnit)
                                        If iu.IsDxKit Then
                                            If iu.IsDxKitTccMultiUnit Then
                                                isDownFlag = True
                                                Dim temptube As Tube = DirectCast(tubeItem, Tube)
                                                outObject = temptube
                                            End If
                                        End If
                                    Case ObjectTypeKeys.電磁弁
                                        Dim fs As FlowSelector = DirectCast(outObject, FlowSelector)
                                        If fs.Master IsNot Nothing AndAlso fs.Master.IsMulti Then
                                            isDownFlag = True
                                        End If
                                    Case ObjectTypeKeys.分岐菅, ObjectTypeKeys.ヘッダー, ObjectTypeKeys.立ち管
                                        isDownFlag = True
                                    Case Else
                                        'do nothing
                                End Select
                            End If
                            If isUpFlag Then
                                If isDownFlag Then
                                    ' When both ends qualify, the equivalent length between the
                                    ' two objects is kept if it is the largest so far.
                                    length = Math.Max(length, _tubingSystem.Connection.GetTopConnectedTubeLength(outObject, inObject, True, Nothing))
                                End If
                            End If
                        End If
                    End If
                Next
                '垂直部間の長さで最大のものを返す
                For Each tubeItem As Tube In _tubingSystem.VerticalTubes
                    ' Vertical tubes are matched to their riser by tube key. Only risers with
                    ' exactly one inlet and at least one outlet are measured.
                    Dim r As Riser = _tubingSystem.Risers.SearchRiserFromTube(tubeItem.Key)
                    If r.InItems.Count = 1 AndAlso r.OutItems.Count > 0 Then
                        Dim inObject As Object = Me._tubingSystem.Connection.GetUpperObjectUnitOrAccessory(r.InItems(0), Nothing)
                        Dim outObject As Object = Nothing
                        ' A riser that has its own Branch is used as the lower end itself.
                        ' Otherwise the object below the vertical tube is used.
                        If r.Branch Is Nothing Then
                            outObject = Me._tubingSystem.Connection.GetDownerObjectUnitOrAccessory(tubeItem, Nothing)
                        Else
                            outObject = r
                        End If
                        Dim inType As ObjectTypeKeys = GetObjectType(inObject)
                        Dim outType As ObjectTypeKeys = GetObjectType(outObject)
                        If inType = ObjectTypeKeys.分岐菅 OrElse inType = ObjectTypeKeys.立ち管 Then
                            If outType = ObjectTypeKeys.分岐菅 OrElse outType = ObjectTypeKeys.立ち管 Then
                                length = Math.Max(length, _tubingSystem.Connection.GetTopConnectedTubeLength(outObject, inObject, True, Nothing))
                            End If
                        End If
                    End If
                Next

                'DXCOIL室内機相手の垂直部間の長さで大きな方を表示
                For Each indoor In _tubingSystem.IndoorUnits.Where(Function(iu As IndoorUnit) (iu.IsDxKit) AndAlso (iu.DxType = GlobalModule.DxIFType.TCC OrElse iu.DxType = GlobalModule.DxIFType.TCTC))
                    length = Math.Max(length, indoor.GetDxKitFarthestBetweenBranchLength(True, _tubingSystem.EquivalentLengthRatio))
                Next

                target.Value = length

            Case SystemCheckKeys.Ou_落差最大値

                Dim value = Decimal.MinValue
                ' Systems with one outdoor unit or none exit here, so the Decimal.MinValue start
                ' value is never written.
                If _tubingSystem.OutdoorUnits.Count <= 1 Then Exit Sub
                For Each ou As OutdoorUnit In _tubingSystem.OutdoorUnits
                    value = Math.Max(value, ou.Elevation)
                Next
                target.Value = value

            Case SystemCheckKeys.Ou_落差最小値

                Dim value = Decimal.MaxValue
                ' As with the maximum, the Decimal.MaxValue start can only be written when there
                ' are at least two outdoor units.
                If _tubingSystem.OutdoorUnits.Count <= 1 Then Exit Sub
                For Each ou As OutdoorUnit In _tubingSystem.OutdoorUnits
                    value = Math.Min(value, ou.Elevation)
                Next
                target.Value = value

            Case SystemCheckKeys.Iu_落差最大値_Ouより上
                ' In the Japanese region, only units above the outdoor unit (positive elevation)
                ' count, and the result is floored at 0. Other regions take the plain maximum. A
                ' positive PMV elevation is added first. Example: elevation 3 with PMV 1.5 gives
                ' 4.5.
                Dim isFirstRegionKeysJapanese As Boolean = GetBuildRegionKey() = FirstRegionKeys.Japanese
                Dim value As Decimal = Decimal.MinValue
                For Each iu As IndoorUnit In _tubingSystem.IndoorUnits
                    Dim iuElevation As Decimal = iu.Elevation
                    If iu.PMVConnect Then
                        If iu.PMVElevation > 0 Then
                            iuElevation = iuElevation + iu.PMVElevation
                        End If
                    End If
                    If isFirstRegionKeysJapanese Then
                        If iuElevation > 0 Then
                            value = Math.Max(value, iuElevation)
                        End If
                    Else
                        value = Math.Max(value, iuElevation)
                    End If
                Next
                If isFirstRegionKeysJapanese Then
                    target.Value = Math.Max(0, value)
                Else
                    target.Value = value
                End If

            Case SystemCheckKeys.Iu_落差最小値_Ouより下
                ' This mirrors the case above for units below the outdoor unit. Only a negative
                ' PMV elevation is added, and in the Japanese region only negative values count,
                ' capped at 0. Example: elevation -2 with PMV -1 gives -3.
                Dim isFirstRegionKeysJapanese As Boolean = GetBuildRegionKey() = FirstRegionKeys.Japanese
                Dim value As Decimal = Decimal.MaxValue
                For Each iu As IndoorUnit In _tubingSystem.IndoorUnits
                    Dim iuElevation = iu.Elevation
                    If iu.PMVConnect Then
                        If iu.PMVElevation < 0 Then
                            iuElevation = iuElevation + iu.PMVElevation
                        End If
                    End If
                    If isFirstRegionKeysJapanese Then
                        If iuElevation < 0 Then
                            value = Math.Min(value, iuElevation)
                        End If
                    Else
                        value = Math.Min(value, iuElevation)
                    End If
                Next
                If isFirstRegionKeysJapanese Then
                    target.Value = Math.Min(0, value)
                Else
                    target.Value = value
                End If
                ' IsLimitMinus is set in every region once this case has run, even when the value
                ' is 0.
                target.IsLimitMinus = True
            Case SystemCheckKeys.Ou_Iu間落差_H1
                Dim temp As Decimal = Me._tubingSystem.GetElevDiff_H1()
                ' A returned value of -1 or below is not written, so target.Value keeps its entry
                ' value.
                If temp > -1 Then
                    target.Value = temp
                End If
            Case SystemCheckKeys.Iu間落差_H2
                Dim resultMax = Decimal.MinValue
                Dim resultMin = Decimal.MaxValue
                Dim isOnlyHotWaterModules As Boolean = True

                ' Hot water modules are skipped. If every indoor unit is one, or there are none,
                ' the flag stays True and nothing is written.
                For Each iu In _tubingSystem.IndoorUnits
                    If iu.IsHotWaterModule Then Continue For

                    isOnlyHotWaterModules = False

                    Dim valueMax As Decimal = iu.Elevation
                    If iu.PMVConnect Then
                        If iu.PMVElevation > 0 Then
                            valueMax = valueMax + iu.PMVElevation
                        End If
                    End If
                    Dim valueMin As Decimal = iu.Elevation
                    If iu.PMVConnect Then
                        If iu.PMVElevation < 0 Then
                            valueMin = valueMin + iu.PMVElevation
                        End If
                    End If
                    ' The highest point of each unit includes a positive PMV elevation, and the
                    ' lowest point a negative one. Example: units at 2 with PMV 1.5 and at -3 with
                    ' PMV -1 give 3.5 - (-4) = 7.5.
                    resultMax = Math.Max(resultMax, valueMax)
                    resultMin = Math.Min(resultMin, valueMin)
                Next

                If isOnlyHotWaterModules Then Exit Select

                target.Value = resultMax - resultMin
            Case SystemCheckKeys.HWM混在_室内機間落差H2_室外機が上, SystemCheckKeys.HWM混在_室内機間落差H2_室外機が下
                ' In this generic path the HWM-mixed H2 items are always removed from the results.
                _results.Remove(target.LimitItem.Order)
            Case SystemCheckKeys.Ou間落差_H3, SystemCheckKeys.室外機間落差_H4
                Dim resultMax = Decimal.MinValue
                Dim resultMin = Decimal.MaxValue
                ' The spread between the highest and lowest outdoor unit is reported only when
                ' there are two or more outdoor units.
                If _tubingSystem.OutdoorUnits.Count <= 1 Then Exit Sub
                For Each ou As OutdoorUnit In _tubingSystem.OutdoorUnits
                    resultMax = Math.Max(resultMax, ou.Elevation)
                    resultMin = Math.Min(resultMin, ou.Elevation)
                Next
                target.Value = resultMax - resultMin
            Case SystemCheckKeys.同一FS接続でグループ制御されたIu間落差実長_H4
                Dim isSingle As Boolean = False
                For Each fs As FlowSelector In _tubingSystem.FlowSelectors
                    ' isSingle becomes True for any single, non-long-pipe selector with a master,
                    ' even if it feeds fewer than two units. The item is then kept with whatever
                    ' value it has.
                    If fs.Master IsNot Nothing AndAlso Not fs.Master.IsMulti AndAlso Not fs.IsLongPipe Then
                        isSingle = True
                        Dim ius As List(Of IndoorUnit) = _tubingSystem.Connection.GetBottomConnectedIndoorUnits(fs, Nothing)
                        If ius.Count > 1 Then
                            Dim resultMax = Decimal.MinValue
                            Dim resultMin = Decimal.MaxValue
                            For Each iu As IndoorUnit In ius
                                Dim valueMax As Decimal = iu.Elevation
                                If iu.PMVConnect Then
                                    If iu.PMVElevation > 0 Then
                                        valueMax = valueMax + iu.PMVElevation
                                    End If
                                End If
                                Dim valueMin As Decimal = iu.Elevation
                                If iu.PMVConnect Then
                                    If iu.PMVElevation < 0 Then
                                        valueMin = valueMin + iu.PMVElevation
                                    End If
                                End If
                                resultMax = Math.Max(resultMax, valueMax)
                                resultMin = Math.Min(resultMin, valueMin)
                            Next
                            If resultMax = Decimal.MaxValue OrElse resultMin = Decimal.MinValue Then
                                target.Value = 0
                            Else
                                ' Each selector's elevation spread, including PMV offsets, is
                                ' folded into target.Value with Math.Max, so the largest group
                                ' spread is reported.
                                target.Value = Math.Max(target.Value, resultMax - resultMin)
                            End If
                        End If
                    End If
                Next
                If isSingle Then
                Else
                    _results.Remove(target.LimitItem.Order)
                End If
            Case SystemCheckKeys.FS配下分岐の室内機間落差_H3
                ' Any flow selector at all keeps this item, whether or not it has a master. Only
                ' systems with no selectors remove it.
                Dim isMulti As Boolean = _tubingSystem.FlowSelectors.Any()
                If isMulti Then
                    For Each fs As FlowSelector In _tubingSystem.FlowSelectors
                        Dim ius As List(Of IndoorUnit) = _tubingSystem.Connection.GetBottomConnectedIndoorUnits(fs, Nothing)
                        If ius.Count > 1 Then
                            Dim resultMax = Decimal.MinValue
                            Dim resultMin = Decimal.MaxValue
                            For Each iu As IndoorUnit In ius
                                Dim valueMax As Decimal = iu.Elevation
                                If iu.PMVConnect Then
                                    If iu.PMVElevation > 0 Then
                                        valueMax = valueMax + iu.PMVElevation
                                    End If
                                End If
                                Dim valueMin As Decimal = iu.Elevation
                                If iu.PMVConnect Then
                                    If iu.PMVElevation < 0 Then
                                        valueMin = valueMin + iu.PMVElevation
                                    End If
                                End If
                                resultMax = Math.Max(resultMax, valueMax)
                                resultMin = Math.Min(resultMin, valueMin)
                            Next
                            If resultMax = Decimal.MaxValue OrElse resultMin = Decimal.MinValue Then
                                target.Value = 0
                            Else
                                target.Value = Math.Max(target.Value, resultMax - resultMin)
                            End If
                        End If
                    Next
                Else
                    _results.Remove(target.LimitItem.Order)
                End If
            Case SystemCheckKeys.限界濃度
                ' Limit density divides the total refrigerant amount,
                ' AdditionalChargeAmount(True), by the smallest room volume.
                If _tubingSystem.Rooms.Count > 0 Then
                    Dim volume As Decimal = _tubingSystem.AdditionalChargeAmount(True)
                    Dim volumeMin As Decimal = 0
                    Dim volumeMin2 As Decimal = 0
                    For Each checkRoom In _tubingSystem.Rooms
                        ' Excluded rooms and rooms with no positive volume are skipped. That is
                        ' what lets 0 serve as the "no room yet" marker in the two minimum
                        ' searches.
                        If checkRoom.ExcludeLimitDencity OrElse checkRoom.Volume <= 0 Then Continue For
                        If IsCheckRoomLimitDencity(checkRoom) Then
                            ' volumeMin considers only rooms that pass IsCheckRoomLimitDencity.
                            ' volumeMin2 considers every counted room.
                            volumeMin = If(volumeMin = 0, checkRoom.Volume, Math.Min(volumeMin, checkRoom.Volume))
                        End If
                        volumeMin2 = If(volumeMin2 = 0, checkRoom.Volume, Math.Min(volumeMin2, checkRoom.Volume))

                    Next
                    If Not volumeMin = 0 Then
                        ' The result is rounded to 3 decimals, halves away from zero. Example:
                        ' 12.5 / 40 = 0.3125 becomes 0.313. With no checked room, Value is left
                        ' unchanged.
                        target.Value = Math.Round(volume / volumeMin, 3, MidpointRounding.AwayFromZero)
                    End If
                    If Not volumeMin2 = 0 Then
                        ' Identifier carries the same ratio computed over all counted rooms, or
                        ' Nothing when none was counted.
                        target.Identifier = Math.Round(volume / volumeMin2, 3, MidpointRounding.AwayFromZero)
                    Else
                        target.Identifier = Nothing
                    End If
                Else
                    ' With no rooms at all, Value becomes 0 and Identifier is left as it was.
                    target.Value = 0
                End If

            Case SystemCheckKeys.追加冷媒量
                ' The False flag gives only the additional charge, while the True flag below gives
                ' the total refrigerant amount.
                target.Value = _tubingSystem.AdditionalChargeAmount(False)
            Case SystemCheckKeys.冷媒量合計
                target.Value = _tubingSystem.AdditionalChargeAmount(True)
            Case SystemCheckKeys.マルチFSの分岐後総配管長実長_4ポート, SystemCheckKeys.マルチFSの分岐後総配管長実長_6ポート
                For Each fs As FlowSelector In _tubingSystem.FlowSelectors
                    If fs.Master IsNot Nothing AndAlso fs.Master.IsMulti Then
                        ' AndAlso binds tighter than OrElse, so each key is paired only with its
                        ' own port count: 4 with 4 and 6 with 6.
                        If itemKey = SystemCheckKeys.マルチFSの分岐後総配管長実長_4ポート AndAlso fs.Master.BranchCount = 4 OrElse
                            itemKey = SystemCheckKeys.マルチFSの分岐後総配管長実長_6ポート AndAlso fs.Master.BranchCount = 6 Then
                            target.Value = Math.Max(target.Value, _tubingSystem.Connection.GetBottomConnectedTubeLength(fs, False, Nothing, Nothing))
                        End If
                    End If
                Next
            Case SystemCheckKeys.PMV_Iu最大実長
                ' The largest PMV-to-indoor length among PMV-connected units is reported. The item
                ' is removed when no unit has a PMV.
                Dim result = False
                Dim length As Decimal = 0
                For Each iu As IndoorUnit In _tubingSystem.IndoorUnits
                    If iu.PMVConnect Then
                        result = True
                        length = Math.Max(length, iu.PMVtoIULength)
                    End If
                Next
                If result Then
                    target.Value = length
                Else
                    _results.Remove(target.LimitItem.Order)
                End If
            Case SystemCheckKeys.PMV_Iu最小実長
                Dim result = False
                ' The shortest PMV-to-indoor length is taken the same way, starting from
                ' Decimal.MaxValue. The start value cannot be written because the item is removed
                ' when no unit has a PMV.
                Dim length = Decimal.MaxValue
                For Each iu As IndoorUnit In _tubingSystem.IndoorUnits
                    If iu.PMVConnect Then
                        result = True
                        length = Math.Min(length, iu.PMVtoIULength)
                    End If
                Next
                If result Then
                    target.Value = length
                Else
                    _results.Remove(target.LimitItem.Order)
                End If
            Case SystemCheckKeys.メイン配管最大実長_ALL外調機用_L1
                ' The maximum and minimum keys for L1 receive the same main tube real length, and
                ' the L1e keys the same equivalent length. Nothing is written without a main tube.
                If _tubingSystem.MainTube Is Nothing Then Exit Select
                target.Value = _tubingSystem.Connection.GetMainTubeLength(_tubingSystem.MainTube, False, Nothing, Nothing)
            Case SystemCheckKeys.メイン配管最大相当長_ALL外調機用_L1e
                If _tubingSystem.MainTube Is Nothing Then Exit Select
                target.Value = _tubingSystem.Connection.GetMainTubeLength(_tubingSystem.MainTube, True, Nothing, Nothing)
            Case SystemCheckKeys.メイン配管最小実長_ALL外調機用_L1
                If _tubingSystem.MainTube Is Nothing Then Exit Select
                target.Value = _tubingSystem.Connection.GetMainTubeLength(_tubingSystem.MainTube, False, Nothing, Nothing)
            Case SystemCheckKeys.メイン配管最小相当長_ALL外調機用_L1e
                If _tubingSystem.MainTube Is Nothing Then Exit Select
                target.Value = _tubingSystem.Connection.GetMainTubeLength(_tubingSystem.MainTube, True, Nothing, Nothing)
            Case SystemCheckKeys.マルチFS後の室内間落差H5
                Dim Ismulti As Boolean = False
                Dim value As Decimal = 0
                For Each fs As FlowSelector In _tubingSystem.FlowSelectors

                    If fs.Master IsNot Nothing AndAlso fs.Master.IsMulti Then

                        Ismulti = True

                        Dim valueMin As Decimal = Decimal.MaxValue
                        Dim valueMax As Decimal = Decimal.MinValue
                        ' For each multi selector, the spread between its units' highest point
                        ' (with positive PMV elevation) and lowest point (with negative PMV
                        ' elevation) is taken, and the largest spread across selectors is
                        ' reported.
                        For Each iu As IndoorUnit In _tubingSystem.Connection.GetBottomConnectedIndoorUnits(fs, Nothing)
                            Dim valueUp As Decimal = iu.Elevation
                            If iu.PMVConnect Then
                                If iu.PMVElevation > 0 Then
                                    valueUp = valueUp + iu.PMVElevation
                                End If
                            End If
                            Dim valueDown As Decimal = iu.Elevation
                            If iu.PMVConnect Then
                                If iu.PMVElevation < 0 Then
                                    valueDown = valueDown + iu.PMVElevation
                                End If
                            End If
                            valueMin = Math.Min(valueMin, valueDown)
                            valueMax = Math.Max(valueMax, valueUp)
                        Next
                        If valueMin = Decimal.MaxValue OrElse valueMax = Decimal.MinValue Then
                            ' A multi selector with no indoor units below it contributes 0. It
                            ' still marks the item as applicable.
                            value = Math.Max(value, 0)
                        Else
                            value = Math.Max(value, valueMax - valueMin)
                        End If

                    End If
                Next

                If Ismulti Then
                    target.Value = value
                Else
                    _results.Remove(target.LimitItem.Order)
                End If
            Case SystemCheckKeys.シングルFS4シリーズ後の室内間落差H6
                Dim IsLongFS As Boolean = False
                Dim value As Decimal = 0
                For Each fs As FlowSelector In _tubingSystem.FlowSelectors
                    ' Only single, long-pipe selectors feeding more than one indoor unit are
                    ' considered, and the item is removed if there are none.
                    If fs.Master IsNot Nothing AndAlso Not fs.Master.IsMulti AndAlso fs.IsLongPipe _
                        AndAlso _tubingSystem.Connection.GetBottomConnectedIndoorUnits(fs, Nothing).Count > 1 Then
                        IsLongFS = True
                        Dim valueMin As Decimal = Decimal.MaxValue
                        Dim valueMax As Decimal = Decimal.MinValue
                        For Each iu As IndoorUnit In _tubingSystem.Connection.GetBottomConnectedIndoorUnits(fs, Nothing)
                            Dim valueUp As Decimal = iu.Elevation
                            If iu.PMVConnect Then
                                If iu.PMVElevation > 0 Then
                                    valueUp = valueUp + iu.PMVElevation
                                End If
                            End If
                            Dim valueDown As Decimal = iu.Elevation
                            If iu.PMVConnect Then
                                If iu.PMVElevation < 0 Then
                                    valueDown = valueDown + iu.PMVElevation
                                End If
                            End If
                            valueMin = Math.Min(valueMin, valueDown)
                            valueMax = Math.Max(valueMax, valueUp)
                        Next
                        If valueMin = Decimal.MaxValue OrElse valueMax = Decimal.MinValue Then
                            value = 0
                        Else
                            value = Math.Max(value, valueMax - valueMin)
                        End If
                    End If
                Next

                If IsLongFS Then
                    target.Value = value
                Else
                    _results.Remove(target.LimitItem.Order)
                End If
            Case SystemCheckKeys.Iu_PMV間最大落差
                Dim result = False
                Dim resultValue As Decimal = 0
                ' value starts at 0, so PMV-connected units with only negative PMV elevations
                ' report 0.
                For Each iu As IndoorUnit In _tubingSystem.IndoorUnits
                    If iu.PMVConnect Then
                        result = True
                        resultValue = Math.Max(resultValue, iu.PMVElevation)
                    End If
                Next
                If result Then
                    target.Value = resultValue
                Else
                    _results.Remove(target.LimitItem.Order)
                End If
            Case SystemCheckKeys.FSユニットグループ最大相当長
                Dim result = True
                ' The Japanese region measures both multi and single selectors with real lengths
                ' up to the selector. Other regions measure only single selectors, with equivalent
                ' lengths.
                If GetBuildRegionKey() = FirstRegionKeys.Japanese Then
                    For Each fs As FlowSelector In _tubingSystem.FlowSelectors
                        If Not fs.Master Is Nothing Then
                            'IU or Accessary
                            If fs.OutItems.Count > 0 Then
                                If fs.Master.IsMulti Then
                                    For i As Integer = 0 To fs.OutItems.Count - 1
                                        Dim portTube As Tube = TryCast(fs.OutItems(i), Tube)

                                        ' For multi selectors, each port's indoor units are
                                        ' measured. A port with any unit at all marks the item as
                                        ' applicable.
                                        Dim bottomIus As List(Of IndoorUnit) = _tubingSystem.Connection.GetBottomConnectedIndoorUnits(portTube, Nothing)
                                        If bottomIus.Count > 0 Then
                                            result = False
                                            For Each iu As IndoorUnit In bottomIus
                                                Dim tempLength As Decimal = _tubingSystem.Connection.GetTopConnectedTubeLength(iu, fs, False, Nothing)
                                                target.Value = Math.Max(target.Value, tempLength)
                                                ' Identifier is overwritten for every measured unit.
                                                ' It ends up as the last selector that had units,
                                                ' which is not necessarily the one holding the
                                                ' maximum.
                                                target.Identifier = fs
                                            Next
                                        End If
                                    Next
                                Else
                                    Dim bottomIus As List(Of IndoorUnit) = _tubingSystem.Connection.GetBottomConnectedIndoorUnits(fs, Nothing)
                                    ''' ChekerModuls.vb CheckFS3シリーズを同時にリスト取得の追加に伴って追加.
                                    If bottomIus.Count > 1 Then
                                        result = False
                                        For Each iu As IndoorUnit In bottomIus
                                            Dim tempLength As Decimal = _tubingSystem.Connection.GetTopConnectedTubeLength(iu, fs, False, Nothing)
                                            target.Value = Math.Max(target.Value, tempLength)
                                            target.Identifier = fs
                                        Next
                                    End If
                                End If
                            End If
                        End If
                    Next
                Else
                    For Each fs As FlowSelector In _tubingSystem.FlowSelectors
                        If Not fs.Master Is Nothing AndAlso Not fs.Master.IsMulti Then
                            If fs.OutItems.Count > 0 Then
                                Dim bottomIus As List(Of IndoorUnit) = _tubingSystem.Connection.GetBottomConnectedIndoorUnits(fs, Nothing)
                                ''' ChekerModuls.vb CheckFS3シリーズを同時にリスト取得の追加に伴って追加.
                                If bottomIus.Count > 1 Then
                                    result = False
                                    For Each iu As IndoorUnit In bottomIus
                                        Dim tempLength As Decimal = _tubingSystem.Connection.GetTopConnectedTubeLength(iu, fs, True, Nothing)
                                        target.Value = Math.Max(target.Value, tempLength)
                                    Next
                                End If
                            End If
                        End If
                    Next
                End If
                ' result stays True only when no selector was measured, and then the item is
                ' removed.
                If result Then
                    _results.Remove(target.LimitItem.Order)
                End If

            Case SystemCheckKeys.Iu容量総和に対するWithDXCoil機容量合計の割合
                Dim allIDU As Decimal = 0
                Dim idutypeDX As Decimal = 0
                ' Every unit's master CapacityCode goes into the total. Only units whose
                ' MasterDivision key is 15 or 16 also go into the numerator.
                For Each iu As IndoorUnit In _tubingSystem.IndoorUnits
                    allIDU += iu.Master(False).CapacityCode
                    If iu.MasterDivision.Key = 15 OrElse iu.MasterDivision.Key = 16 Then

                        idutypeDX += iu.Master(False).CapacityCode
                    End If
                Next
                If allIDU <> 0 Then
                    ' The ratio is rounded to 1 decimal, halves away from zero. Example: 3 of 8
                    ' gives 0.375, which becomes 0.4. A zero total leaves Value unchanged.
                    target.Value = Math.Round(idutypeDX / allIDU, 1, MidpointRounding.AwayFromZero)
                End If
                Exit Select

            ' In this generic path every HWM-mixed H5 and HWM elevation item is removed from the
            ' results.
            Case SystemCheckKeys.HWM混在_HWM_室内機間落差H5_室外機が上, SystemCheckKeys.HWM混在_HWM_室内機間落差H5_室外機が下
                _results.Remove(target.LimitItem.Order)
            Case SystemCheckKeys.HWM混在_HWM_室内機間落差H5, SystemCheckKeys.HWM間落差_SHRMu
                _results.Remove(target.LimitItem.Order)
            Case SystemCheckKeys.HWM混在_HWM間落差
                _results.Remove(target.LimitItem.Order)

            Case SystemCheckKeys.ALL外調室内機間落差
                ' When both kinds of mixed fresh-air unit are present, the larger of their two
                ' elevation values is used. Otherwise one kind needs at least two units, or the
                ' item is removed.
                If _tubingSystem.MixedFreshAirIndoorUnitCount() >= 1 AndAlso _tubingSystem.MixedFreshAirIndoorUnitCount_Utype() >= 1 Then
                    target.Value = Math.Max(_tubingSystem.MixedFreshAirIndoorUnitElevation(), _tubingSystem.MixedFreshAirIndoorUnitElevation_Utype())
                ElseIf _tubingSystem.MixedFreshAirIndoorUnitCount() >= 2 Then
                    target.Value = _tubingSystem.MixedFreshAirIndoorUnitElevation()
                ElseIf _tubingSystem.MixedFreshAirIndoorUnitCount_Utype() >= 2 Then
                    target.Value = _tubingSystem.MixedFreshAirIndoorUnitElevation_Utype()
                Else
                    _results.Remove(target.LimitItem.Order)
                End If

            Case SystemCheckKeys.マルチFSユニットUシリーズ_分岐後総配管実長_4ポート, SystemCheckKeys.マルチFSユニットUシリーズ_分岐後総配管実長_8ポート, SystemCheckKeys.マルチFSユニットUシリーズ_分岐後総配管実長_12ポート
                For Each fs As FlowSelector In _tubingSystem.FlowSelectors
                    If fs.Master IsNot Nothing AndAlso
                       fs.Master.IsMulti Then
                        If fs.Master.SeriesKey = 1 OrElse fs.Master.SeriesKey = 5 Then
                            ' AndAlso binds tighter than OrElse, so each key is paired with its
                            ' own port count of 4, 8 or 12. Only multi selectors of SeriesKey 1 or
                            ' 5 are measured.
                            If itemKey = SystemCheckKeys.マルチFSユニットUシリーズ_分岐後総配管実長_4ポート AndAlso fs.Master.BranchCount = 4 OrElse
                                itemKey = SystemCheckKeys.マルチFSユニットUシリーズ_分岐後総配管実長_8ポート AndAlso fs.Master.BranchCount = 8 OrElse
                                itemKey = SystemCheckKeys.マルチFSユニットUシリーズ_分岐後総配管実長_12ポート AndAlso fs.Master.BranchCount = 12 Then
                                target.Value = Math.Max(target.Value, _tubingSystem.Connection.GetBottomConnectedTubeLength(fs, False, Nothing, Nothing))

                            End If
                        End If
                    End If
                Next

            Case SystemCheckKeys.ユニットごとの最短配管長
                ' The shortest drawn tube length is reported. With no drawn tubes, the
                ' Decimal.MaxValue start becomes 0.
                Dim length As Decimal = Decimal.MaxValue
                For Each tubeItem As Tube In _tubingSystem.Tubes
                    length = Math.Min(length, tubeItem.Length)
                Next
                If length = Decimal.MaxValue Then
                    length = 0
                End If
                target.Value = length
            Case SystemCheckKeys.外気処理ユニット室外機間落差
                Dim target_value As Decimal = Decimal.MinValue
                Dim flg As Boolean = True
                For Each iu In _tubingSystem.IndoorUnits
                    ' Only the first indoor unit that passes IsAllFreshAir_Utype(True) is used,
                    ' and its elevation is reported as an absolute value. The item is removed when
                    ' there is none.
                    If iu.IsAllFreshAir_Utype(True) Then
                        flg = False
                        target_value = Math.Abs(iu.Elevation)
                        Exit For
                    End If
                Next
                If flg Then
                    _results.Remove(target.LimitItem.Order)
                Else
                    target.Value = target_value
                End If
            Case SystemCheckKeys.最遠配管_最短配管_差分
                Dim bottomLength As Decimal = Decimal.MaxValue
                Dim topLength As Decimal = Decimal.MinValue
                ' The item is removed when there is no main tube or at most one indoor unit.
                If _tubingSystem.MainTube Is Nothing OrElse _tubingSystem.IndoorUnits.Count <= 1 Then
                    _results.Remove(target.LimitItem.Order)
                Else
                    Dim temp As Decimal = 0D
                    For Each indoor In _tubingSystem.IndoorUnits
                        ' Each indoor unit's real path up to the main tube is measured, and the
                        ' longest minus the shortest is reported. Example: paths 12, 20 and 30
                        ' give 30 - 12 = 18.
                        temp = _tubingSystem.Connection.GetTopConnectedTubeLength(indoor, _tubingSystem.MainTube, False, Nothing)
                        bottomLength = Math.Min(bottomLength, temp)
                        topLength = Math.Max(topLength, temp)
                    Next
                    target.Value = topLength - bottomLength
                End If
            ' These keys are accepted here but left unchanged by this method.
            Case SystemCheckKeys.SHRM用IU間落差_Ex制限値_OUより下1, SystemCheckKeys.SHRM用IU間落差_Ex制限値_OUより下2,
                 SystemCheckKeys.分岐管間差の最大長_LC用, SystemCheckKeys.室外機から室内機_最短配管長_LC用,
                 SystemCheckKeys.ユニットごとの最遠配管長, SystemCheckKeys.総配管長の最大値,
                 SystemCheckKeys.液管総延長_相当長, SystemCheckKeys.PressureLoss
                'do nothing
            Case Else
                ' Keys not listed in any case leave the target unchanged.
                Exit Sub
        End Select

    End Sub

End Class
