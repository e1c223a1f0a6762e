' Sets the default gas, liquid and, for 3-way tubes, discharge sizes of one tube from
' capacity-ordered fixed piping tables. Tubes with more than one inlet or outlet are left alone;
' IMS systems and large PAC systems not between outdoor units are handed to their own routines.
' Otherwise the method finds the nearest unit or accessory above and below the tube, resolves a
' table key, and picks a table and a horsepower capacity from that pair of neighbours. The table
' is then scanned for the first row above that capacity, and region, system and renewal rules
' adjust the row's sizes. Branch tubes are capped at the main tube's sizes, and a final rooftop
' step may reset the main tube's gas size. The method reads shared system state such as
' _systemDivision, _renewalMode and _mainTube, and writes BalancePipeSize.
Imports Belnedex.DrawingObjects
Imports Belnedex.CADDrawing
Imports VALVIRIO
Imports VALVIRIO.SystemDrawing.Model.GlobalModule

Partial Public Class TubingSystem
    Inherits DocumentDataCountKeyObjectItemBase(Of TubingSystems, TubingSystem)

#Region "配管サイズの設定"
    ''' <summary> 選択された配管にデフォルトの配管サイズを設定します(旧HP算定方法)</summary>
    Public Sub SetTubeSizeHP(tb As Tube, Optional isBetweenOu As Boolean = False)
        'JIRA no.3800 Uタイプも旧HP方式の換算としました
        If tb.InItems.Count <= 1 AndAlso tb.OutItems.Count <= 1 Then
            ' Only tubes with at most one inlet and one outlet are sized. IMS, and large PAC
            ' outside outdoor-unit links, use their own routines and return before any table
            ' lookup.
            If IsIMS Then
                ' IMS systems are sized entirely by SetTubeSizeIMS. Nothing below runs for them,
                ' including the rooftop gas step at the end of the method.
                SetTubeSizeIMS(tb)
                Exit Sub
            ElseIf isLargePAC AndAlso isBetweenOu = False Then
                ' When isBetweenOu is True, large PAC tubes fall through to the general logic
                ' instead. They are then sized from the between-outdoor-units table further down,
                ' like any other link between outdoor units.
                SetTubeSizeLargePAC(tb)
                Exit Sub
            End If

            '接続オブジェクト等の定義
            Dim upperObjType, downerObjType As ObjectTypeKeys
            ' Declared as Object because the neighbour may be a unit, valve, header or fitting.
            ' Later cases cast it with CType or TryCast according to the type key read from it.
            Dim upperObj, downerObj As Object
            ' Later steps test this reference with Is against the FixedDatas tables. So the table
            ' chosen here also decides which non-default-row, capping and size-down rules apply.
            Dim targetFixed As SortedDictionary(Of Integer, FixedPipingBase)
            ' This is the horsepower each row's CapacityHP is compared with. Despite the name, on
            ' the outdoor-unit, main-pipe and between-unit paths it is an outdoor unit's capacity.
            ' It is rounded to two decimals, away from zero, before the table pass.
            Dim indoorCapacity As Decimal = 0

            ' The cases below treat ObjectTypeKeys.None as the absence of any unit or accessory on
            ' that side of the tube.
            upperObjType = ObjectTypeKeys.None
            downerObjType = ObjectTypeKeys.None
            upperObj = Nothing
            downerObj = Nothing
            ' Both lookups start from this tube and go up or down the connection. The objects
            ' found feed the type keys and are reused later for capacity reads, valve checks and
            ' length measurements.
            upperObj = Connection.GetUpperObjectUnitOrAccessory(tb, Nothing)
            downerObj = Connection.GetDownerObjectUnitOrAccessory(tb, Nothing)
            ' Only these type keys are compared in the case selection below. The objects
            ' themselves are used only for capacity reads and casts.
            upperObjType = GetObjectType(upperObj)
            downerObjType = GetObjectType(downerObj)

            '接続先が立ち管の場合は分岐管の定義に置き換える
            If upperObjType = ObjectTypeKeys.立ち管 Then
                ' A riser is sized exactly like a branch piece, so the cases below never test for
                ' a riser.
                upperObjType = ObjectTypeKeys.分岐菅
            End If
            ' The same substitution applies downstream, so a riser between two branches or headers
            ' matches the branch-to-branch cases.
            If downerObjType = ObjectTypeKeys.立ち管 Then
                downerObjType = ObjectTypeKeys.分岐菅
            End If

            ' Table key precedence: the division default is replaced by the master outdoor unit's
            ' key when that is nonzero, then by the renewal key in renewal mode when that is
            ' nonzero. Example: 10, 20 and 30 with _renewalMode give 30.
            Dim pipingTableKey = _systemDivision.PipingTableKey
            '(2014.1.28 GHP用の適用表がある場合はGHPの適用表を使用する)
            Dim masterOu As FixedOutdoorUnit = GetSystemOuMaster()
            ' A master outdoor unit whose PipingTableKey is 0 has no table of its own, so the
            ' division default stays in force.
            If masterOu IsNot Nothing AndAlso masterOu.PipingTableKey <> 0 Then
                pipingTableKey = masterOu.PipingTableKey
            End If
            '(2014.6)リニューアル時は既設換算+50%で
            If _renewalMode AndAlso _systemDivision.PipingTableKey_Renewal <> 0 Then
                pipingTableKey = _systemDivision.PipingTableKey_Renewal
            End If

            ' Only renewal drawings reset a tube that has nothing on either side. In normal
            ' drawings such a tube continues, and unless it is an outdoor-unit or main tube it
            ' reaches the final Case Else and is sized from the branch table.
            If Not _systemDivision Is Nothing Then
                'リニューアル配管図時は上下とも機器でない時はサイズ下げのため範囲外にも接続可とする為
                '接続オブジェクト定義で非機器→0にしているのを元に戻す
                If _systemDivision.IsRenewal OrElse _renewalMode OrElse Me._systemDivision(_jpmini_RenewalType) Then
                    ' All three sizes zero means "not yet sized". Later steps overwrite a tube
                    ' whose gas and liquid are both zero even when it is not at standard diameter.
                    If upperObjType = ObjectTypeKeys.None AndAlso downerObjType = ObjectTypeKeys.None Then
                        tb.BasePipes.Gaz = 0D
                        tb.BasePipes.Discharge = 0D
                        tb.BasePipes.Liquid = 0D
                        ' Returning here leaves the tube with zero sizes and also skips the
                        ' rooftop gas step at the end.
                        Exit Sub
                    End If
                End If
            End If

            'メイン管路の長さチェックで使用するメイン管路リスト
            Dim listMainTube As New List(Of Tube)
            ' The return value is discarded. Only the filled list is used, to test whether this
            ' tube lies on the main path.
            Connection.GetMainTubeLength(MainTube, False, Nothing, listMainTube)

            '2015.11 戻す #3237
            'SV-FS の接続がある場合は、配管寸法を1段階小さいものに変える
            Dim svToFsFlag As Boolean
            ' Read only when svToFsFlag comes back True. It then stands in for the downstream
            ' indoor unit in the indoor-unit case.
            Dim svConnectedIu As IndoorUnit
            Dim beforeSvFsLength As Decimal
            ' These two flags pick the RealLimitType that default 3-way rows must carry in
            ' non-renewal sizing, with sizedown checked before sizeup.
            Dim isSizedown_SHRMu, isSizeup_SHRMu As Boolean
            ' Output of CheckFsToIu_1on1_SHRMu. It replaces the top tube length only in the length
            ' test of the indoor-unit scan, and only when that check reports a one-to-one link.
            Dim iu_1on1_beforeSvFsLength As Decimal = 0D

            ' Only the OtherRef renewal type changes the table key here. Every other renewal type
            ' keeps the key resolved above.
            Select Case _jpmini_RenewalType
                Case JPMini_RenewalType.OtherRef
                    ' This runs after the renewal override, so for OtherRef tubes on the main path
                    ' the renewal key always wins.
                    If listMainTube.Contains(tb) Then
                        'PSH 100xx シリーズで "既存(％)設定がonの時に他冷媒管につなぐ場合の設定機能を設ける。
                        pipingTableKey = _systemDivision.PipingTableKey_Renewal
                    End If
            End Select

            svToFsFlag = False
            svConnectedIu = Nothing
            beforeSvFsLength = 0D

            ' The three values reset above are outputs. svToFsFlag sends the tube to the
            ' indoor-unit case, svConnectedIu replaces the downstream unit, and beforeSvFsLength
            ' replaces the top tube length.
            CheckSVconnectIU_1on1(tb, upperObj, downerObj, downerObjType, svToFsFlag, svConnectedIu, beforeSvFsLength)

            isSizedown_SHRMu = False
            isSizeup_SHRMu = False

            ' Links between outdoor units bypass the neighbour-based selection entirely. They are
            ' sized by the summed cooling horsepower of the outdoor units connected above the
            ' tube.
            If isBetweenOu Then
                targetFixed = FixedDatas.Piping_BetweenOutdoorunits
                indoorCapacity = _connection.GetTopConnectedOutdoorUnitsCapacity(tb, CapacityKinds.ByHorsePower, CoolHeatKeys.冷房, Nothing)
            Else
                ' Select Case True runs only the first Case that holds, so order decides.
                ' IsOuConnect wins over the main-tube test. The shutoff-valve cases that require
                ' svToFsFlag = False come before the indoor-unit case, so a branch or header above
                ' a shutoff valve with svToFsFlag True is sized by the indoor-unit case.
                Select Case True
                    'GHP 室外機との間の配管については室外機のHPを基準とする。 170711-10
                    Case tb.IsOuConnect = True
                        ' Outdoor-unit connect rows are indexed by the outdoor unit's own capacity
                        ' code, not by the indoor load the tube serves.
                        targetFixed = FixedDatas.Piping_OutdoorunitConnects
                        ' This assumes the upper object is an OutdoorUnit. Any other type makes
                        ' CType throw InvalidCastException.
                        indoorCapacity = CType(upperObj, OutdoorUnit).Master.CapacityCode
                    ' Main pipes are sized by the master outdoor unit's capacity rather than the
                    ' load below. So every tube on the main path starts from the same row of the
                    ' main-pipe table.
                    Case tb.IsMainTube OrElse upperObjType = ObjectTypeKeys.室外機 '室外機直下の分岐ピースもメイン管
                        targetFixed = FixedDatas.Piping_Mainpipe
                        Dim mainOu As FixedOutdoorUnit = GetSystemOuMaster()
                        If mainOu IsNot Nothing Then
                            ' Without a master outdoor unit the capacity stays 0, so the first row
                            ' with a positive CapacityHP is applied.
                            indoorCapacity = mainOu.CapacityCode
                        End If

                        ' A single-OU, single-IU MiNi_SMMS_7 main tube is sized from the
                        ' indoor-connect table by the indoor unit's capacity. It returns at once,
                        ' so main-tube capping and the later rules never apply to it.
                        If _systemDivision IsNot Nothing AndAlso Me._systemDivision.SystemCategoryKey = SystemTypeKeys.MiNi_SMMS_7 AndAlso
                            _outdoorUnits.Count = 1 AndAlso _indoorUnits.Count = 1 AndAlso downerObjType = ObjectTypeKeys.室内機 Then
                            ' The capacity switches from the outdoor unit's to the only indoor
                            ' unit's. The first qualifying row is applied and the tube is forced
                            ' to 2-way.
                            indoorCapacity = CType(downerObj, IndoorUnit).Master(False).CapacityCode
                            ' Unlike the general indoor-unit scan, this loop ignores IsDefault,
                            ' FromFS and length rules; only the table key, the capacity and
                            ' nonzero sizes matter. If no row qualifies, the main-pipe table pass
                            ' still runs, but with the indoor unit's capacity, because
                            ' indoorCapacity was already replaced.
                            For Each fipk As FixedPiping_IndoorunitConnect In FixedDatas.Piping_IndoorunitConnect.Values
                                If fipk.PipingTableKey = pipingTableKey AndAlso
                                    indoorCapacity < fipk.CapacityHP Then
                                    If fipk.GasPipesize > 0 AndAlso fipk.Liquidsize > 0 Then
                                        ' Forcing 2-way leaves BasePipes.Discharge as it was. Only
                                        ' the gas and liquid sizes come from the row.
                                        tb.Type = TubeTypes._2Way
                                        tb.BasePipes.Gaz = fipk.GasPipesize
                                        tb.BasePipes.Liquid = fipk.Liquidsize
                                        ' IsSelectedByKW is set False wherever this method writes
                                        ' sizes from a table row.
                                        tb.IsSelectedByKW = False
                                        Exit Sub
                                    End If
                                End If
                            Next

                        End If

                    ' Every pairing of branch, header, solenoid valve and shutoff valve uses the
                    ' branch-to-branch table, with the cooling HP summed over the indoor units
                    ' below.
                    Case upperObjType = ObjectTypeKeys.分岐菅 AndAlso downerObjType = ObjectTypeKeys.分岐菅
                        ' The load below a tube shrinks toward the indoor units, so tubes further
                        ' downstream land on smaller rows. Their result is later capped at the
                        ' main tube's sizes.
                        targetFixed = FixedDatas.Piping_BranchToBranch
                        indoorCapacity = _connection.GetBottomConnectedIndoorUnitsCapacity(tb, CapacityKinds.ByHorsePower, CoolHeatKeys.冷房, Nothing)
                    Case upperObjType = ObjectTypeKeys.分岐菅 AndAlso downerObjType = ObjectTypeKeys.ヘッダー
                        targetFixed = FixedDatas.Piping_BranchToBranch
                        indoorCapacity = _connection.GetBottomConnectedIndoorUnitsCapacity(tb, CapacityKinds.ByHorsePower, CoolHeatKeys.冷房, Nothing)
                    Case upperObjType = ObjectTypeKeys.ヘッダー AndAlso downerObjType = ObjectTypeKeys.ヘッダー
                        targetFixed = FixedDatas.Piping_BranchToBranch
                        indoorCapacity = _connection.GetBottomConnectedIndoorUnitsCapacity(tb, CapacityKinds.ByHorsePower, CoolHeatKeys.冷房, Nothing)
                    Case upperObjType = ObjectTypeKeys.ヘッダー AndAlso downerObjType = ObjectTypeKeys.分岐菅
                        targetFixed = FixedDatas.Piping_BranchToBranch
                        indoorCapacity = _connection.GetBottomConnectedIndoorUnitsCapacity(tb, CapacityKinds.ByHorsePower, CoolHeatKeys.冷房, Nothing)
                    ' The branch-to-solenoid-valve pairing is the only one that also evaluates the
                    ' SHRM-u size-down and size-up checks.
                    Case upperObjType = ObjectTypeKeys.分岐菅 AndAlso downerObjType = ObjectTypeKeys.電磁弁
                        targetFixed = FixedDatas.Piping_BranchToBranch
                        indoorCapacity = _connection.GetBottomConnectedIndoorUnitsCapacity(tb, CapacityKinds.ByHorsePower, CoolHeatKeys.冷房, Nothing)

                        'SHRM-u専用サイズが選択されたか
                        isSizedown_SHRMu = CheckBtoBSizedown_SHRMu(tb, pipingTableKey, False)
                        ' These flags become True only in this case. Everywhere else the 3-way
                        ' filter accepts only rows whose RealLimitType is None.
                        isSizeup_SHRMu = CheckBtoBSizeup_SHRMu(tb)

                    Case upperObjType = ObjectTypeKeys.ヘッダー AndAlso downerObjType = ObjectTypeKeys.電磁弁
                        targetFixed = FixedDatas.Piping_BranchToBranch
                        indoorCapacity = _connection.GetBottomConnectedIndoorUnitsCapacity(tb, CapacityKinds.ByHorsePower, CoolHeatKeys.冷房, Nothing)
                    Case upperObjType = ObjectTypeKeys.電磁弁 AndAlso downerObjType = ObjectTypeKeys.分岐菅
                        targetFixed = FixedDatas.Piping_BranchToBranch
                        indoorCapacity = _connection.GetBottomConnectedIndoorUnitsCapacity(tb, CapacityKinds.ByHorsePower, CoolHeatKeys.冷房, Nothing)
                    Case upperObjType = ObjectTypeKeys.電磁弁 AndAlso downerObjType = ObjectTypeKeys.ヘッダー
                        targetFixed = FixedDatas.Piping_BranchToBranch
                        indoorCapacity = _connection.GetBottomConnectedIndoorUnitsCapacity(tb, CapacityKinds.ByHorsePower, CoolHeatKeys.冷房, Nothing)

                    Case upperObjType = ObjectTypeKeys.分岐菅 AndAlso downerObjType = ObjectTypeKeys.シャットオフバルブ AndAlso svToFsFlag = False
                        targetFixed = FixedDatas.Piping_BranchToBranch
                        indoorCapacity = _connection.GetBottomConnectedIndoorUnitsCapacity(tb, CapacityKinds.ByHorsePower, CoolHeatKeys.冷房, Nothing)
                    Case upperObjType = ObjectTypeKeys.ヘッダー AndAlso downerObjType = ObjectTypeKeys.シャットオフバルブ AndAlso svToFsFlag = False
                        targetFixed = FixedDatas.Piping_BranchToBranch
                        indoorCapacity = _connection.GetBottomConnectedIndoorUnitsCapacity(tb, CapacityKinds.ByHorsePower, CoolHeatKeys.冷房, Nothing)
                    ' A tube leaving a shutoff valve into a branch starts as branch-to-branch
                    ' sizing. The block below may switch it to main-pipe sizing.
                    Case upperObjType = ObjectTypeKeys.シャットオフバルブ AndAlso downerObjType = ObjectTypeKeys.分岐菅
                        targetFixed = FixedDatas.Piping_BranchToBranch
                        indoorCapacity = _connection.GetBottomConnectedIndoorUnitsCapacity(tb, CapacityKinds.ByHorsePower, CoolHeatKeys.冷房, Nothing)

                        'JPMini R32VRF Multi series
                        '(2016.11)
                        '室外機直下の分岐ピースもメイン管
                        'SV接続がある時、その先分岐がついている場合メイン管とする
                        If GetBuildRegionKey() = FirstRegionKeys.Japanese AndAlso isR32VRF Then
                            ' For Japanese R32VRF systems, a shutoff valve whose single inlet tube
                            ' is a main tube makes this tube a main pipe, sized by the master
                            ' outdoor unit's capacity.
                            Dim sv As ShutoffValve = TryCast(upperObj, ShutoffValve)
                            ' An upper object typed as a shutoff valve that is not a ShutoffValve
                            ' instance leaves the branch-to-branch choice in place.
                            If sv IsNot Nothing Then
                                '先の管の数が1つならメイン管
                                If sv.InItems.Count = 1 Then
                                    ' A shutoff valve with several inlets, a non-Tube inlet, or an
                                    ' inlet tube not flagged as main also keeps branch-to-branch
                                    ' sizing.
                                    Dim svInTube = TryCast(sv.InItems(0), Tube)
                                    If svInTube IsNot Nothing AndAlso svInTube.IsMainTube Then
                                        targetFixed = FixedDatas.Piping_Mainpipe
                                        Dim svMasterOu As FixedOutdoorUnit = GetSystemOuMaster()
                                        If svMasterOu IsNot Nothing Then
                                            ' Without a master outdoor unit, the table still
                                            ' switches to main pipe but the capacity stays the
                                            ' branch load computed above.
                                            indoorCapacity = svMasterOu.CapacityCode
                                        End If
                                    End If
                                End If
                            End If
                        End If

                    Case upperObjType = ObjectTypeKeys.シャットオフバルブ AndAlso downerObjType = ObjectTypeKeys.ヘッダー
                        targetFixed = FixedDatas.Piping_BranchToBranch
                        indoorCapacity = _connection.GetBottomConnectedIndoorUnitsCapacity(tb, CapacityKinds.ByHorsePower, CoolHeatKeys.冷房, Nothing)

                    ' Reached for any tube ending at an indoor unit, and for any tube marked by
                    ' svToFsFlag whatever its upper neighbour, but only once every earlier case
                    ' has failed.
                    Case downerObjType = ObjectTypeKeys.室内機 OrElse svToFsFlag
                        '(2016.08)
                        Dim iu As IndoorUnit = TryCast(downerObj, IndoorUnit)

                        ' With SV-to-FS sizing, the unit found behind the valve replaces downerObj
                        ' for capacity and unit checks.
                        If svToFsFlag Then
                            ' This overrides the TryCast result, which is Nothing whenever
                            ' downerObj is not an IndoorUnit, such as a valve.
                            iu = svConnectedIu
                        End If

                        ' Without a model the capacity stays 0, so the smallest positive row
                        ' applies.
                        If iu.Master(False) IsNot Nothing Then
                            indoorCapacity = iu.Master(False).CapacityCode
                        End If

                        ' flg True means a table was chosen here and the indoor-connect scan is
                        ' skipped. If flg stays False and no row returns, targetFixed stays
                        ' Nothing, the table pass is skipped and the tube keeps its current sizes.
                        Dim flg As Boolean = False
                        ' Flexible floor-standing units use the branch-to-branch table with the
                        ' unit's own capacity. The DX-kit rules below can still replace that
                        ' table.
                        If iu.IsFlexAirStand Then
                            '床置FS-IU接続の場合は分岐管
                            targetFixed = FixedDatas.Piping_BranchToBranch
                            flg = True
                        End If

                        Dim fs_1on1_flg As Boolean = False

                        ' Runs for every tube in this case. Its two outputs are read only by the
                        ' length test inside the indoor-connect scan.
                        CheckFsToIu_1on1_SHRMu(upperObj, downerObj, fs_1on1_flg, iu_1on1_beforeSvFsLength)

                        ' DX kits are handled per build region. Regions not listed leave flg and
                        ' targetFixed as they were set above.
                        If iu.IsDxKit Then
                            Select Case GetBuildRegionKey()
                                ' North American DX kits use the main-pipe table unless the
                                ' capacity is under 168 with at most one DX valve. In that case
                                ' the indoor-connect scan runs.
                                Case FirstRegionKeys.NorthAmerica
                                    '168案件の folder 3006 様を参考にした対応
                                    '168未満
                                    If iu.Master(False).CapacityCode < 168D AndAlso
                                        iu.GetDxValveCount <= 1 Then
                                        '304案件を参考にした対応
                                    ElseIf iu.GetDxValveCount = 0 Then
                                        ' Both remaining outcomes choose the main-pipe table. The
                                        ' capacity stays the DX kit's own capacity code, not the
                                        ' master outdoor unit's.
                                        targetFixed = FixedDatas.Piping_Mainpipe
                                        flg = True
                                    Else
                                        targetFixed = FixedDatas.Piping_Mainpipe
                                        flg = True
                                    End If
                                    'JIRA 304,305の対応
                                Case FirstRegionKeys.Europe, FirstRegionKeys.MiddleEast, FirstRegionKeys.Global, FirstRegionKeys.India, FirstRegionKeys.Africa
                                    '追加指定時
                                    If iu.Master(False) IsNot Nothing AndAlso iu.Master(False).SpecialActionKey = SpecialActionKeys.DX追加可能な接続 Then
                                        ' The DX valve rows are capped at the main tube sizes.
                                        ' Without a main tube nothing is set here and the scan
                                        ' falls through.
                                        Dim fips As IEnumerable(Of FixedPipingBase) =
                                            FixedDatas.Piping_DxValveConnect.Values.Where(Function(item) item.PipingTableKey = pipingTableKey)
                                        ' Rows are visited in the dictionary's order, filtered to
                                        ' the resolved table key. The first with a capacity above
                                        ' the unit's and both sizes nonzero is applied.
                                        If fips.Count > 0 Then
                                            For Each fip In fips
                                                If indoorCapacity < fip.CapacityHP Then
                                                    If fip.GasPipesize <> 0D AndAlso fip.Liquidsize <> 0D Then
                                                        tb.Type = TubeTypes._2Way
                                                        If _mainTube IsNot Nothing Then
                                                            ' Example: a row gas size of 15.88 against a main
                                                            ' gas size of 12.7 gives 12.7. The liquid side is
                                                            ' capped the same way, and the tube type becomes
                                                            ' 2-way.
                                                            tb.BasePipes.Gaz = Math.Min(fip.GasPipesize, _mainTube.BasePipes.Gaz)
                                                            tb.BasePipes.Liquid = Math.Min(fip.Liquidsize, _mainTube.BasePipes.Liquid)
                                                            Exit Sub
                                                        End If
                                                    End If
                                                End If
                                            Next
                                        End If
                                    End If
                                    '今回実装では"1"が最大の追加指定となる
                                    If iu.GetDxValveCount > 1 Then
                                        ' Only one extra DX connection is handled by the rows
                                        ' above, so more than one valve falls back to
                                        ' branch-to-branch.
                                        targetFixed = FixedDatas.Piping_BranchToBranch
                                        flg = True
                                    End If
                            End Select
                        End If

                        If Not flg Then
                            ' A row decides the size only when all of these hold: the table key
                            ' matches, the FS series filter matches FromFS, the row is default,
                            ' the capacity is under CapacityHP and the length rule holds. Rows
                            ' without both sizes are passed over and the scan goes on.
                            For Each fip As FixedPiping_IndoorunitConnect In FixedDatas.Piping_IndoorunitConnect.Values
                                ' Rows are read in key order, so among rows passing every test the
                                ' one with the smallest key is applied.
                                If fip.PipingTableKey = pipingTableKey Then
                                    '適用するかの判定
                                    Dim isDeciedHere As Boolean = False
                                    ' checkSeries is recomputed for each row, although it depends
                                    ' only on the upper object and not on the row.
                                    Dim checkSeries As Boolean = False

                                    If upperObjType = ObjectTypeKeys.電磁弁 Then
                                        ' This relies on a solenoid-type upper object being a
                                        ' FlowSelector. Any other type makes CType throw
                                        ' InvalidCastException.
                                        Dim fs As FlowSelector = CType(upperObj, FlowSelector)

                                        If fs.Master IsNot Nothing Then
                                            If Not fs.Master.IsMulti Then
                                                ' A single, non-multi flow selector of series 3 or 5
                                                ' limits the scan to FromFS rows. Any other upper
                                                ' object limits it to rows without FromFS.
                                                If fs.Master.SeriesKey = 3 OrElse fs.Master.SeriesKey = 5 Then
                                                    checkSeries = True
                                                End If
                                            End If
                                        End If

                                    End If

                                    '差膨れ有の場合、長さ条件を満たしているかのチェックは
                                    '接続管の長さ - 差膨れ管の長さ で行う
                                    Dim topTubeLength As Decimal = Connection.GetTopConnectedTubeLength(downerObj, upperObj, False, Nothing)

                                    ' The top length is looked up again for each row. This
                                    ' override and the one-to-one override further down are the
                                    ' only things that change it.
                                    If svToFsFlag Then
                                        topTubeLength = beforeSvFsLength
                                    End If

                                    If (checkSeries AndAlso fip.FromFS) OrElse (Not checkSeries AndAlso Not fip.FromFS) Then

                                        If fip.IsDefault Then

                                            ' With a CheckLength, a top length over it admits only
                                            ' CheckOver rows, and a length at or under it admits
                                            ' only rows without CheckOver. Example: CheckLength 10
                                            ' with a 12 m tube admits only CheckOver rows. A
                                            ' CheckLength of 0 skips the length test.
                                            If fip.CheckLength <> 0D Then
                                                ' The one-to-one override applies only to rows that
                                                ' carry a CheckLength. The next row starts again
                                                ' from the freshly looked-up length.
                                                If fs_1on1_flg Then
                                                    topTubeLength = iu_1on1_beforeSvFsLength
                                                End If
                                                If fip.CheckLength < topTubeLength Then
                                                    If fip.CheckOver Then
                                                        If indoorCapacity < fip.CapacityHP Then
                                                            isDeciedHere = True
                                                        End If
                                                    End If
                                                ElseIf fip.CheckOver = False Then
                                                    If indoorCapacity < fip.CapacityHP Then
                                                        isDeciedHere = True
                                                    End If
                                                End If
                                            Else
                                                If indoorCapacity < fip.CapacityHP Then
                                                    isDeciedHere = True
                                                End If
                                            End If
                                        End If
                                    End If


                                    ' The cooling-only switch from 3-way to 2-way happens before
                                    ' the size check. So the tube stays 2-way even when this row
                                    ' lacks sizes and the scan moves on.
                                    If isDeciedHere Then
                                        'Ui直下の3Wayはここで設定済みの2way配管とする
                                        If tb.Type = TubeTypes._3Way Then
                                            ' A cooling-only unit needs no discharge line, so a
                                            ' 3-way tube becomes 2-way.
                                            If iu.IsCoolingOnly Then
                                                tb.Type = TubeTypes._2Way
                                            End If
                                        End If
                                        If fip.GasPipesize > 0 AndAlso fip.Liquidsize > 0 Then
                                            If _systemDivision IsNot Nothing Then
                                                'ｼｽﾃﾑ区分によりサイズの決定を変える場合
                                                'リニューアル配管図時は更新モードのみ
                                                If _systemDivision.IsRenewal OrElse _renewalMode OrElse
                                                    (Me._systemDivision(_jpmini_RenewalType) AndAlso listMainTube.Contains(tb)) Then

                                                    If fip.IsDefault = False Then

                                                    Else
                                                        ' In renewal, a tube already holding non-standard
                                                        ' sizes keeps them, and only the recorded standard
                                                        ' sizes follow the row. Example: a tube set by hand
                                                        ' to gas 19.05 with DiameterIsStandard False stays
                                                        ' at 19.05, while StandardGasPipeSize takes the
                                                        ' row's value.
                                                        If (tb.BasePipes.Gaz = 0D AndAlso tb.BasePipes.Liquid = 0D) OrElse tb.DiameterIsStandard Then
                                                            tb.BasePipes.Gaz = fip.GasPipesize
                                                            tb.BasePipes.Liquid = fip.Liquidsize
                                                        End If
                                                        tb.StandardGasPipeSize = fip.GasPipesize
                                                        tb.StandardLiquidPipeSise = fip.Liquidsize
                                                        tb.IsSelectedByKW = False

                                                    End If
                                                Else
                                                    ' Outside renewal, the row's gas and liquid
                                                    ' overwrite the tube's sizes whatever they were,
                                                    ' including manual ones.
                                                    If fip.IsDefault Then
                                                        tb.BasePipes.Gaz = fip.GasPipesize
                                                        tb.BasePipes.Liquid = fip.Liquidsize
                                                        tb.IsSelectedByKW = False
                                                    End If
                                                End If
                                            Else
                                                ' With no system division, the row is applied
                                                ' directly, and the main-tube capping below is
                                                ' skipped because it requires a division.
                                                If fip.IsDefault Then
                                                    tb.BasePipes.Gaz = fip.GasPipesize
                                                    tb.BasePipes.Liquid = fip.Liquidsize
                                                    tb.IsSelectedByKW = False
                                                End If
                                            End If
                                            '(2016.7)SHRM-f Plus 優先順位:3
                                            If _systemDivision IsNot Nothing AndAlso Not _systemDivision.IsRenewal AndAlso Not _systemDivision(_jpmini_RenewalType) AndAlso Not _renewalMode Then
                                                ' Outside every renewal mode, an indoor-unit tube
                                                ' never ends larger than the main tube on any line.
                                                ' Example: a row liquid size of 9.52 against a main
                                                ' liquid size of 6.35 gives 6.35.
                                                If _mainTube IsNot Nothing Then
                                                    If tb.BasePipes.Gaz > _mainTube.BasePipes.Gaz Then
                                                        '(2017.9)397より、IUのSHRMu用BtoB径Sizeが優先できるように変更
                                                        tb.BasePipes.Gaz = _mainTube.BasePipes.Gaz
                                                    End If
                                                    If tb.BasePipes.Liquid > _mainTube.BasePipes.Liquid Then
                                                        tb.BasePipes.Liquid = _mainTube.BasePipes.Liquid
                                                    End If
                                                    ' Discharge is capped only for tubes still 3-way.
                                                    ' Tubes to cooling-only units were already made
                                                    ' 2-way above.
                                                    If tb.Type = TubeTypes._3Way Then
                                                        If tb.BasePipes.Discharge > _mainTube.BasePipes.Discharge Then
                                                            tb.BasePipes.Discharge = _mainTube.BasePipes.Discharge
                                                        End If
                                                    End If
                                                End If

                                            End If

                                            ' Returning here skips the table pass below and the
                                            ' rooftop gas step at the end of the method.
                                            Exit Sub
                                        End If
                                    End If
                                End If
                            Next
                        End If
                    Case downerObjType = ObjectTypeKeys.エンドキャップ
                        targetFixed = FixedDatas.Piping_BranchToBranch
                        ' With a capacity of 0, the strict comparison admits every row with a
                        ' positive CapacityHP, so the first qualifying branch row is applied.
                        indoorCapacity = 0D  '直管13.05の上流条件を満たさないための暫定処置
                    ' Any other pairing where both neighbours exist uses branch-to-branch sizing
                    ' with the load below.
                    Case downerObjType <> ObjectTypeKeys.None AndAlso upperObjType <> ObjectTypeKeys.None
                        targetFixed = FixedDatas.Piping_BranchToBranch
                        indoorCapacity = _connection.GetBottomConnectedIndoorUnitsCapacity(tb, CapacityKinds.ByHorsePower, CoolHeatKeys.冷房, Nothing)
                    ' Reached when at least one neighbour is None and no earlier case matched. It
                    ' sizes exactly like the case above.
                    Case Else
                        '暫定対応 150831 内容はTubingSystemConnection参照
                        targetFixed = FixedDatas.Piping_BranchToBranch
                        indoorCapacity = _connection.GetBottomConnectedIndoorUnitsCapacity(tb, CapacityKinds.ByHorsePower, CoolHeatKeys.冷房, Nothing)
                End Select
            End If
            'リストが決定されていないのならデフォルトの設定をしない
            indoorCapacity = Math.Round(indoorCapacity, 2, MidpointRounding.AwayFromZero)

            ' targetFixed is Nothing only when the indoor-unit case chose no table. Then only the
            ' rooftop gas step below runs.
            If targetFixed Is Nothing = False Then

                ' These two carry a reverse-up row out of the scan to the R32 Hfan step after the
                ' loop. That step picks the final sizes from rows of the same capacity.
                Dim reverseUpSelected As Boolean = False
                Dim reverseUpCapacity As Decimal = 0D
                ' True only when the division is a U-type system. It gates the floor-standing
                ' rules: the 9999-capacity branch flag and the main-pipe liquid rule for
                ' capacities of 94 or more.
                Dim isUSA_SHRMuAHU As Boolean = _systemDivision IsNot Nothing AndAlso _systemDivision.IsUtypeSystem

                '(2019.12) 437 SHRMu 床置用
                Dim isUs_SHRMu_AHU_MainPipe_30HP_Applicable As Boolean = False

                ' SortedDictionary yields rows in ascending key order. The first row whose
                ' CapacityHP is above the capacity is applied, and most paths then leave the loop.
                ' Continue For moves on to the next, larger row. Example: rows of 4, 6 and 10 HP
                ' with a capacity of 6 give the 10 HP row, because the test is strict.
                For Each fip As FixedPipingBase In targetFixed.Values
                    ' Rows with other table keys are skipped. One table holds a separate capacity
                    ' ladder for each key, interleaved in the same ordered dictionary.
                    If fip.PipingTableKey = pipingTableKey Then

                        Dim coolCapacity As Double = 0.0
                        coolCapacity = Convert.ToDouble(fip.CapacityHP)
                        ' Rows with zero CapacityHP never match. The comparison is done in Double.
                        If coolCapacity > 0 AndAlso Convert.ToDouble(indoorCapacity) < coolCapacity Then
                            'リバースUPの場合の
                            If fip.ReverseUP = True AndAlso fip.RefrigerantSaveLength <> 0D AndAlso fip.RefrigerantSaveH1 <> 0D Then
                                ' A reverse-up row with both saving limits set ends the scan
                                ' before any size is written. The sizes are then left to the R32
                                ' Hfan step after the loop.
                                reverseUpSelected = True
                                reverseUpCapacity = fip.CapacityHP
                                Exit For
                            End If

                            ' Tube types other than 2-way and 3-way match neither case. Every row
                            ' is then passed over, and the loop ends without writing any size.
                            Select Case tb.Type
                                Case TubeTypes._2Way
                                    If fip.GasPipesize > 0 AndAlso fip.Liquidsize > 0 Then
                                        If fip.IsDefault Then
                                            'ｼｽﾃﾑ区分によりサイズの決定を変える場合
                                            'リニューアル配管図時は更新モードのみ
                                            If _systemDivision IsNot Nothing AndAlso (_systemDivision.IsRenewal OrElse _renewalMode OrElse
                                                (Me._systemDivision(_jpmini_RenewalType) AndAlso listMainTube.Contains(tb))) Then

                                                ' A manually sized renewal tube keeps its base
                                                ' sizes, but its standard sizes are still updated
                                                ' from the row.
                                                If tb.Renewal_ManualSized = False Then
                                                    If (tb.BasePipes.Gaz = 0D AndAlso tb.BasePipes.Liquid = 0D) OrElse tb.DiameterIsStandard Then
                                                        tb.BasePipes.Gaz = fip.GasPipesize
                                                        tb.BasePipes.Liquid = fip.Liquidsize
                                                    End If
                                                End If
                                                tb.StandardGasPipeSize = fip.GasPipesize
                                                tb.StandardLiquidPipeSise = fip.Liquidsize
                                                tb.IsSelectedByKW = False

                                            Else
                                                ' SHRM_u 2-way sizing accepts only rows whose limit
                                                ' type is None. Other rows pass to the next larger
                                                ' row.
                                                If _systemDivision.SystemCategoryKey = SystemTypeKeys.SHRM_u Then

                                                    Select Case fip.RealLimitType
                                                        Case BtoBLimitTypes.None
                                                        Case Else
                                                            Continue For
                                                    End Select

                                                End If

                                                ' Outside renewal, a default row's gas and liquid
                                                ' overwrite the tube's sizes whatever they were.
                                                tb.BasePipes.Gaz = fip.GasPipesize
                                                tb.BasePipes.Liquid = fip.Liquidsize

                                                '(2019.12) 437 SHRMu 床置用
                                                If isUSA_SHRMuAHU AndAlso targetFixed Is FixedDatas.Piping_BranchToBranch AndAlso fip.CapacityHP = 9999D Then
                                                    '共鳴管を30HP以上として適用するため
                                                    isUs_SHRMu_AHU_MainPipe_30HP_Applicable = True
                                                End If
                                                tb.IsSelectedByKW = False
                                            End If
                                        Else
                                            ' Non-default rows are ignored for main and branch
                                            ' tables but applied for outdoor-unit and between-unit
                                            ' tables.
                                            Select Case targetFixed Is FixedDatas.Piping_Mainpipe OrElse targetFixed Is FixedDatas.Piping_BranchToBranch
                                                Case True
                                                    Continue For
                                                Case Else
                                                    tb.BasePipes.Gaz = fip.GasPipesize
                                                    tb.BasePipes.Liquid = fip.Liquidsize
                                                    tb.IsSelectedByKW = False
                                            End Select
                                        End If

                                        ' The balance size is kept only for a tube leaving an
                                        ' outdoor unit directly.
                                        If (upperObjType = ObjectTypeKeys.室外機) AndAlso tb.IsOuConnect Then
                                            ' BalancePipeSize is set on the system, not on the
                                            ' tube, so each outdoor-unit tube sized here
                                            ' overwrites it.
                                            BalancePipeSize = fip.Balancesize
                                        End If

                                        ''冷媒削減指定がある場合の対応
                                        '2017.4 TRV違いの対応
                                        If GlobalModule.IsRefrigerantSavingRegion Then
                                            '    '(2017.2) 冷媒削減指定
                                            If fip.RefrigerantSaveLength <> 0D AndAlso fip.RefrigerantSaveH1 <> 0D AndAlso fip.RefrigerantSaveLiquidSize <> 0D AndAlso _systemDivision IsNot Nothing Then
                                                Dim Is_Refrigerant_Saving_System As Boolean = False

                                                'SM固有基準の場合で追加RSサイズが適応できる場合
                                                Select Case _systemDivision.SystemSubCategoryKey
                                                    Case SystemSubCategoryKeys.Standard
                                                        ' A standard subcategory qualifies only when
                                                        ' PipeSizeDownSMMSeSTD is set.
                                                        If PipeSizeDownSMMSeSTD = True Then
                                                            Is_Refrigerant_Saving_System = True
                                                        End If
                                                    Case SystemSubCategoryKeys.RefrigerantSave
                                                        Is_Refrigerant_Saving_System = True
                                                End Select

                                                ' Example: RefrigerantSaveLength 30 and
                                                ' RefrigerantSaveH1 10, with a main length of 25 and
                                                ' an H1 of 8, switches the liquid to
                                                ' RefrigerantSaveLiquidSize. A main length of 35,
                                                ' any zero-length main tube, or an H1 of -1 or below
                                                ' keeps the row's liquid.
                                                If Is_Refrigerant_Saving_System = True Then
                                                    Dim main_L As Decimal
                                                    Dim h1 As Decimal

                                                    '(2017.9)冷媒削減指定 SHRM-f Plus設定の場合、冷媒削減の設定より優先度が低くなる
                                                    Dim mainTube_2 As New List(Of Tube)
                                                    ' Besides returning the length, this call fills
                                                    ' mainTube_2, which is checked for zero-length tubes
                                                    ' before the length limit is tested.
                                                    main_L = _connection.GetMainTubeLength(_mainTube, False, Nothing, mainTube_2)

                                                    '0この管があるかどうか
                                                    If Not mainTube_2.Where(Function(item) item.Length = 0D).Any Then
                                                        If main_L <= fip.RefrigerantSaveLength Then
                                                            'H1
                                                            h1 = GetElevDiff_H1()
                                                            '設定している逆両方を超えている場合
                                                            If h1 > -1 Then
                                                                If h1 <= fip.RefrigerantSaveH1 Then
                                                                    tb.BasePipes.Liquid = fip.RefrigerantSaveLiquidSize
                                                                End If
                                                            End If
                                                        End If
                                                    End If
                                                End If
                                            End If
                                        End If
                                        ''冷媒削減指定がある場合の対応・END

                                        '(2015.5)SM-Pのサイズアップがある場合
                                        If isSMMSu_MainPipeSizeUp(False) Then
                                            ' The size-up liquid replaces whatever the saving rule
                                            ' above wrote. On this path the SMMSu size-down in the
                                            ' Else branch is not applied.
                                            If fip.SizeupLiquid <> 0D Then
                                                tb.BasePipes.Liquid = fip.SizeupLiquid
                                            End If
                                        Else
                                            'SMMSu専用サイズを適用する場合の液管サイズを更新
                                            Dim isApplySMMSuSize As Boolean = False

                                            '(2019.12) 437 SHRMu 床置用
                                            If isUSA_SHRMuAHU AndAlso targetFixed Is FixedDatas.Piping_Mainpipe AndAlso indoorCapacity >= 94D Then
                                                '能力条件を満たしている場合
                                                isApplySMMSuSize = True
                                            End If

                                            ' PipeSizedownSMMSu is consulted only when the
                                            ' floor-standing main-pipe rule did not already enable
                                            ' the SMMSu size.
                                            If (isApplySMMSuSize = False) Then
                                                isApplySMMSuSize = PipeSizedownSMMSu
                                            End If


                                            ' Example: a RefrigerantSaveLength of 50 with a main
                                            ' length of 40 applies RefrigerantSaveLiquidSize. A
                                            ' main length of 60 keeps the liquid written before.
                                            If isApplySMMSuSize AndAlso
                                                fip.RefrigerantSaveLength <> 0 AndAlso fip.RefrigerantSaveLiquidSize <> 0 AndAlso
                                                _connection.GetMainTubeLength(_mainTube, False, Nothing, Nothing) <= fip.RefrigerantSaveLength Then
                                                tb.BasePipes.Liquid = fip.RefrigerantSaveLiquidSize
                                            End If
                                        End If

                                        'ヨーロッパ CNC 寸法要件
                                        If IsEur_SD_CNC AndAlso
                                            targetFixed Is FixedDatas.Piping_Mainpipe AndAlso
                                            fip.RefrigerantSaveLength <> 0 AndAlso
                                            _connection.GetMainTubeLength(_mainTube, True, Nothing, Nothing) > fip.RefrigerantSaveLength Then
                                            ' Sizes were already written for this row, so they
                                            ' stay unless a later row of the same key passes the
                                            ' capacity test and overwrites them. This length is
                                            ' measured with the second argument True, unlike the
                                            ' other length checks in this branch.
                                            Continue For
                                        End If

                                        Dim isSizeUp As Boolean = False
                                        ' A JP R32 liquid size-up blocks the R32 liquid downsizing
                                        ' below. The gas downsizing still applies.
                                        If R32VRF_JP_LiquidSizeUp() Then
                                            If fip.SizeupLiquid <> 0D Then
                                                tb.BasePipes.Liquid = fip.SizeupLiquid
                                                isSizeUp = True
                                            End If
                                        End If
                                        ' R32 JP downsizing measures the main length with
                                        ' GetMainLength_R32JP rather than GetMainTubeLength. This
                                        ' applies only to main-pipe tubes.
                                        If PipeSizeDownR32JP AndAlso targetFixed Is FixedDatas.Piping_Mainpipe Then
                                            Dim mainLength As Decimal

                                            mainLength = GetMainLength_R32JP()

                                            If Not isSizeUp AndAlso fip.RefrigerantSaveLength <> 0 AndAlso fip.RefrigerantSaveLiquidSize <> 0 AndAlso mainLength <= fip.RefrigerantSaveLength Then
                                                tb.BasePipes.Liquid = fip.RefrigerantSaveLiquidSize
                                            End If
                                            ' Gas downsizing has its own limit, SizedownGasLength,
                                            ' and is applied even when the liquid size-up above
                                            ' blocked the liquid downsizing.
                                            If fip.SizedownGasLength <> 0D AndAlso fip.SizedownGas <> 0 AndAlso mainLength <= fip.SizedownGasLength Then
                                                '設定している逆両方を超えている場合
                                                tb.BasePipes.Gaz = fip.SizedownGas
                                            End If
                                        End If

                                        '(2017.11) メインがサイズダウン対応時かつ、選定基準がS-MiniR32 1Fanの場合
                                        If targetFixed Is FixedDatas.Piping_Mainpipe AndAlso _systemDivision IsNot Nothing AndAlso
                                            _systemDivision.SystemCategoryKey = SystemTypeKeys.SM_MiniR32_1fan Then

                                            ' For SM_MiniR32_1fan main pipes, the scan stops only
                                            ' when the H1 and length limits hold. Otherwise it
                                            ' moves to the next larger row, whose sizes then
                                            ' overwrite these. Example: RefrigerantSaveH1 5 with
                                            ' an H1 of 7 moves on.
                                            If fip.RefrigerantSaveH1 = 0D OrElse GetElevDiff_H1() <= fip.RefrigerantSaveH1 Then
                                                'RefrigerantSaveH1を0(使用していない)または、H1がRefrigerantSaveH1以下の場合(条件満たす)
                                                If fip.RefrigerantSaveLength <> 0D AndAlso _mainTube IsNot Nothing Then
                                                    'RefrigerantSaveLengthを使用し、かつメイン配管が設定されている場合に条件検証
                                                    If _connection.GetMainTubeLength(_mainTube, False, Nothing, Nothing) <= fip.RefrigerantSaveLength Then
                                                        '判定が一致した場合に配管サイズが決定する
                                                        Exit For
                                                    End If

                                                Else
                                                    Exit For
                                                End If
                                            End If
                                        Else
                                            ' Every other 2-way path that reaches this point stops
                                            ' at the first row that wrote sizes.
                                            Exit For
                                        End If
                                    End If
                                ' 3-way rows need all three sizes. Rows missing one are passed
                                ' over.
                                Case TubeTypes._3Way
                                    If fip.GasPipesize > 0 AndAlso fip.Liquidsize > 0 AndAlso fip.DischargeSize > 0 Then

                                        If fip.IsDefault Then
                                            'ｼｽﾃﾑ区分によりサイズの決定を変える場合
                                            'リニューアル配管図時は更新モードのみ
                                            If _systemDivision IsNot Nothing AndAlso (_systemDivision.IsRenewal OrElse _renewalMode OrElse
                                                (Me._systemDivision(_jpmini_RenewalType) AndAlso listMainTube.Contains(tb))) Then

                                                Dim isPmiAndS As Boolean
                                                isPmiAndS = False
                                                ' Only a tube with all three sizes zero, or at
                                                ' standard diameter, takes the row's sizes.
                                                ' Otherwise only the standard sizes below change.
                                                If (tb.BasePipes.Gaz = 0D AndAlso tb.BasePipes.Discharge = 0D AndAlso tb.BasePipes.Liquid = 0D) OrElse
                                                    tb.DiameterIsStandard = True Then
                                                    tb.BasePipes.Gaz = fip.GasPipesize
                                                    tb.BasePipes.Discharge = fip.DischargeSize
                                                    If isPmiAndS = True Then
                                                        If fip.SizeupLiquid = 0D OrElse tb.BasePipes.Liquid <> fip.SizeupLiquid Then
                                                            tb.BasePipes.Liquid = fip.Liquidsize
                                                        End If
                                                    Else
                                                        tb.BasePipes.Liquid = fip.Liquidsize
                                                    End If
                                                End If
                                                tb.StandardGasPipeSize = fip.GasPipesize
                                                tb.StandardDisPipeSize = fip.DischargeSize

                                                If isPmiAndS = True AndAlso fip.SizeupLiquid <> 0D Then
                                                    tb.StandardLiquidPipeSise = fip.SizeupLiquid
                                                Else
                                                    tb.StandardLiquidPipeSise = fip.Liquidsize
                                                End If

                                                tb.IsSelectedByKW = False
                                            Else
                                                Dim LimitTypeSelected As Boolean
                                                LimitTypeSelected = False

                                                ' The sizedown flag wins over sizeup. Rows with the
                                                ' wrong limit type pass to the next larger row.
                                                If isSizedown_SHRMu Then
                                                    If fip.RealLimitType = BtoBLimitTypes.SHRMu_Sizedown Then
                                                        LimitTypeSelected = True
                                                    End If
                                                Else
                                                    If isSizeup_SHRMu Then
                                                        If fip.RealLimitType = BtoBLimitTypes.SHRMu_Sizeup Then
                                                            LimitTypeSelected = True
                                                        End If
                                                    Else
                                                        If fip.RealLimitType = BtoBLimitTypes.None Then
                                                            LimitTypeSelected = True
                                                        End If
                                                    End If
                                                End If

                                                If LimitTypeSelected = False Then
                                                    Continue For
                                                End If

                                                ' Outside renewal, a default 3-way row whose limit
                                                ' type matched overwrites all three sizes.
                                                tb.BasePipes.Gaz = fip.GasPipesize
                                                tb.BasePipes.Discharge = fip.DischargeSize
                                                tb.BasePipes.Liquid = fip.Liquidsize
                                                tb.IsSelectedByKW = False
                                            End If
                                        Else
                                            Select Case targetFixed Is FixedDatas.Piping_Mainpipe OrElse targetFixed Is FixedDatas.Piping_BranchToBranch
                                                Case True
                                                    Continue For
                                                Case Else
                                                    tb.BasePipes.Gaz = fip.GasPipesize
                                                    tb.BasePipes.Discharge = fip.DischargeSize
                                                    tb.BasePipes.Liquid = fip.Liquidsize
                                                    tb.IsSelectedByKW = False
                                            End Select
                                        End If

                                        If (upperObjType = ObjectTypeKeys.室外機) AndAlso tb.IsOuConnect Then
                                            BalancePipeSize = fip.Balancesize
                                        End If

                                        ' 3-way refrigerant saving also needs
                                        ' _refrigerantSaveForSHRMe and otherwise follows the same
                                        ' limits as the 2-way rule.
                                        If IsRefrigerantSavingRegion() AndAlso _refrigerantSaveForSHRMe AndAlso fip.RefrigerantSaveLength <> 0D AndAlso fip.RefrigerantSaveH1 <> 0D AndAlso fip.RefrigerantSaveLiquidSize <> 0D Then
                                            Dim main_L As Decimal
                                            Dim h1 As Decimal

                                            Dim mainTube_2 As New List(Of Tube)
                                            main_L = _connection.GetMainTubeLength(_mainTube, False, Nothing, mainTube_2)

                                            '0この管があるかどうか
                                            If Not mainTube_2.Where(Function(item) item.Length = 0D).Any Then
                                                If main_L <= fip.RefrigerantSaveLength Then
                                                    'H1
                                                    h1 = GetElevDiff_H1()
                                                    '設定している逆両方を超えている場合
                                                    If h1 > -1 Then
                                                        If h1 <= fip.RefrigerantSaveH1 Then
                                                            tb.BasePipes.Liquid = fip.RefrigerantSaveLiquidSize
                                                        End If
                                                    End If
                                                End If
                                            End If

                                        End If
                                        ' FirstOrDefault on a dictionary returns an empty
                                        ' KeyValuePair whose Value is Nothing, which the check
                                        ' below relies on. If no row with a capacity of 9999
                                        ' exists, or it has any zero size, the current row's sizes
                                        ' stay.
                                        If isSHRM_u AndAlso targetFixed Is FixedDatas.Piping_Mainpipe Then
                                            ' With the SHRM-u main-pipe size-up, the sizes come
                                            ' from the row with CapacityHP 9999 of the same table
                                            ' key instead of the row found by capacity.
                                            If IsSHRM_u_MainpiprSizeup() Then
                                                Dim fm = FixedDatas.Piping_Mainpipe.Where(Function(item) item.Value.PipingTableKey = pipingTableKey AndAlso item.Value.CapacityHP = 9999D).FirstOrDefault
                                                Dim fipForSHRMu = fm.Value

                                                If fipForSHRMu Is Nothing OrElse fipForSHRMu.GasPipesize = 0D OrElse fipForSHRMu.DischargeSize = 0D OrElse fipForSHRMu.Liquidsize = 0D Then
                                                    Exit For
                                                Else
                                                    tb.BasePipes.Gaz = fipForSHRMu.GasPipesize
                                                    tb.BasePipes.Discharge = fipForSHRMu.DischargeSize
                                                    tb.BasePipes.Liquid = fipForSHRMu.Liquidsize
                                                    Exit For
                                                End If
                                            Else
                                                'SHRM-uでサイズダウンが有効の場合
                                                If PipeSizeDown_SHRM_u = True AndAlso fip.RefrigerantSaveLength <> 0D AndAlso fip.RefrigerantSaveH1 <> 0D AndAlso fip.RefrigerantSaveLiquidSize <> 0D Then
                                                    ' The check-list item looked up here supplies the
                                                    ' value compared with RefrigerantSaveH1. The tube's
                                                    ' own length, not the main length, is compared with
                                                    ' RefrigerantSaveLength. Without that item the
                                                    ' liquid stays.
                                                    Dim informationItem As New SystemCheckList.CheckItem

                                                    If ErrorCheckClass.Results.GetItemByItemKey(1034, informationItem) = True Then
                                                        If informationItem.Value <= fip.RefrigerantSaveH1 AndAlso fip.RefrigerantSaveLength >= tb.Length Then
                                                            tb.BasePipes.Liquid = fip.RefrigerantSaveLiquidSize
                                                            Exit For
                                                        End If
                                                    End If
                                                End If

                                                ' SHRM-u main pipes always stop at this row, whether
                                                ' or not the size-down applied.
                                                Exit For
                                            End If
                                        Else
                                            '(2015.5)SM-Pのサイズアップがある場合
                                            If isSMMSu_MainPipeSizeUp(False) Then
                                                If fip.SizeupLiquid <> 0D Then
                                                    tb.BasePipes.Liquid = fip.SizeupLiquid
                                                    Exit For
                                                End If
                                            Else
                                                'SMMSu専用サイズを適用する場合の液管サイズを更新
                                                Dim isApplySMMSuSize As Boolean = False

                                                '(2019.12) 437 SHRMu 床置用
                                                If isUSA_SHRMuAHU AndAlso targetFixed Is FixedDatas.Piping_Mainpipe AndAlso indoorCapacity >= 94D Then
                                                    '能力条件を満たしている場合
                                                    isApplySMMSuSize = True
                                                End If
                                                If (isApplySMMSuSize = False) Then
                                                    ' Unlike 2-way tubes, 3-way tubes also take this
                                                    ' liquid size when PipeSizeDownR32JP is set.
                                                    isApplySMMSuSize = PipeSizedownSMMSu OrElse PipeSizeDownR32JP
                                                End If


                                                If isApplySMMSuSize AndAlso
                                                    fip.RefrigerantSaveLength <> 0 AndAlso fip.RefrigerantSaveLiquidSize <> 0 AndAlso
                                                    _connection.GetMainTubeLength(_mainTube, False, Nothing, Nothing) <= fip.RefrigerantSaveLength Then
                                                    tb.BasePipes.Liquid = fip.RefrigerantSaveLiquidSize
                                                    Exit For
                                                End If
                                            End If
                                            ' Every 3-way path that writes sizes ends the scan
                                            ' here. Only rows skipped by Continue For lead on to a
                                            ' larger row.
                                            Exit For
                                        End If
                                    End If
                            End Select
                        End If
                    End If
                Next

                '新既換算要件 R32 Hfan 対応
                If reverseUpSelected AndAlso reverseUpCapacity <> 0D Then
                    ' hasR32Hfan is True when any item exists in _pmvKits. It selects rows whose
                    ' ReverseUP flag matches, so without kits the non-reverse-up rows of the same
                    ' capacity are used.
                    Dim hasR32Hfan As Boolean = _pmvKits.Any
                    Dim fips = targetFixed.Values.Where(Function(item) item.PipingTableKey = pipingTableKey AndAlso
                                                                       item.ReverseUP = hasR32Hfan AndAlso
                                                                       item.CapacityHP = reverseUpCapacity)
                    ' fips is a deferred query, so it is re-evaluated by Any, First and For Each.
                    ' With no row meeting the L and H1 limits, the last row's gas and liquid sizes
                    ' remain.
                    If fips.Any Then
                        'R32 Hfan 用一般配管リスト作成
                        Dim hfanMainTubes As New List(Of Tube)
                        'メイン配管長取得
                        Dim main_L As Decimal = _connection.GetMainTubeLength(_mainTube, True, Nothing, hfanMainTubes)

                        '0この管があるかどうか
                        If hfanMainTubes.Where(Function(item) item.Length = 0D).Any Then
                            ' When the main path contains a zero-length tube, the first matching
                            ' row's gas size and saving liquid size are applied without testing L
                            ' or H1.
                            tb.BasePipes.Gaz = fips.First.GasPipesize
                            tb.BasePipes.Liquid = fips.First.RefrigerantSaveLiquidSize
                        Else
                            'H1 取得
                            Dim h1 As Decimal = GetElevDiff_H1()
                            '設定している逆両方を超えている場合
                            If h1 > -1 Then
                                ' Rows are tried in table order, and the first whose length and H1
                                ' limits both cover main_L and H1 takes its saving liquid.
                                ' Example: main_L 40 and H1 5 against rows limited to 30 m and 50
                                ' m picks the second. An H1 of -1 or below skips this loop and
                                ' keeps the scan's sizes.
                                For Each fip In fips
                                    tb.BasePipes.Gaz = fip.GasPipesize
                                    tb.BasePipes.Liquid = fip.Liquidsize
                                    '(2019.10)SHRM-Hfan 用リストの全項目に対し、一般配管図のL制約の判定をします。#4187a      May.7.2020 change 0001/1
                                    If main_L <= fip.RefrigerantSaveLength AndAlso
                                        h1 <= fip.RefrigerantSaveH1 Then
                                        tb.BasePipes.Liquid = fip.RefrigerantSaveLiquidSize
                                        Exit For
                                    End If
                                Next
                            End If
                        End If
                    End If
                End If

                ' In renewal, branch tubes are capped only while they are at standard size and not
                ' manually sized. The flags are cleared first, so they mark only what this run
                ' capped.
                If _systemDivision IsNot Nothing AndAlso (_systemDivision.IsRenewal OrElse _renewalMode OrElse Me._systemDivision(_jpmini_RenewalType)) Then
                    ' Manually sized renewal tubes, non-branch tables, and systems without a main
                    ' tube leave the flags and sizes as they are.
                    If tb.Renewal_ManualSized = False AndAlso targetFixed Is FixedDatas.Piping_BranchToBranch AndAlso _mainTube IsNot Nothing Then
                        tb.SameMainPipeG_AutoPiping = False
                        tb.SameMainPipeL_AutoPiping = False
                        tb.SameMainPipeD_AutoPiping = False

                        Dim isStandardSize As Boolean = False
                        ' Example: a 3-way tube at its standard gas and liquid sizes but with a
                        ' changed discharge size is not capped on any line.
                        If tb.BasePipes.Gaz = tb.StandardGasPipeSize AndAlso tb.BasePipes.Liquid = tb.StandardLiquidPipeSise Then
                            If tb.Type = TubeTypes._3Way Then
                                If tb.BasePipes.Discharge = tb.StandardDisPipeSize Then
                                    isStandardSize = True
                                End If
                            Else
                                isStandardSize = True
                            End If
                        End If

                        If isStandardSize Then
                            ' Each line is capped and flagged on its own, so a tube may end with
                            ' only its liquid marked as matching the main pipe.
                            If tb.BasePipes.Gaz > _mainTube.BasePipes.Gaz Then
                                tb.BasePipes.Gaz = _mainTube.BasePipes.Gaz
                                tb.SameMainPipeG_AutoPiping = True
                            End If
                            If tb.BasePipes.Liquid > _mainTube.BasePipes.Liquid Then
                                tb.BasePipes.Liquid = _mainTube.BasePipes.Liquid
                                tb.SameMainPipeL_AutoPiping = True
                            End If
                            If tb.Type = TubeTypes._3Way AndAlso tb.BasePipes.Discharge > _mainTube.BasePipes.Discharge Then
                                tb.BasePipes.Discharge = _mainTube.BasePipes.Discharge
                                tb.SameMainPipeD_AutoPiping = True
                            End If
                        End If
                    End If
                ElseIf targetFixed Is FixedDatas.Piping_BranchToBranch AndAlso _mainTube IsNot Nothing Then
                    ' Outside renewal, branch tubes are capped unconditionally, manual sizes
                    ' included, and no flags are set.
                    If tb.BasePipes.Gaz > _mainTube.BasePipes.Gaz Then
                        tb.BasePipes.Gaz = _mainTube.BasePipes.Gaz
                    End If
                    If tb.BasePipes.Liquid > _mainTube.BasePipes.Liquid Then
                        tb.BasePipes.Liquid = _mainTube.BasePipes.Liquid
                    End If
                    If tb.Type = TubeTypes._3Way AndAlso tb.BasePipes.Discharge > _mainTube.BasePipes.Discharge Then
                        tb.BasePipes.Discharge = _mainTube.BasePipes.Discharge
                    End If
                    '(2019.12) 437 SHRMu 床置用
                    If isUs_SHRMu_AHU_MainPipe_30HP_Applicable AndAlso _mainTube.BasePipes.Liquid > tb.BasePipes.Liquid Then
                        tb.BasePipes.Liquid = _mainTube.BasePipes.Liquid
                    End If
                End If
            End If

            'メイン配管のセットバック時のサイズダウン制約
            Dim gas As Decimal = 0
            ' The rooftop result changes the main tube's gas size, not this tube's, and runs only
            ' on paths that were not returned from early.
            If Convert.ToBoolean(GetGasPipingDiameter_RoofTop(gas)) Then
                ' The call's result is converted to Boolean. Only when it is True does the value
                ' of gas after the call replace the main tube's gas size.
                _mainTube.BasePipes.Gaz = gas
            End If

        End If
    End Sub
#End Region

End Class
