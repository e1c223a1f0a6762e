' Chooses gas, liquid and, for three-way tubes, discharge pipe sizes for one vertical tube by
' reading capacity-based sizing tables, and writes them into the caller's ByRef tempSize and into
' flags on the tube. It finds the riser pair for the tube and classifies the objects above and
' below it. From those it picks either the indoor-unit rank table or a kW table (main pipe or
' branch-to-branch), together with a capacity, and scans the rows of the selected piping table
' key. Refrigerant-saving and region rules can then shrink the liquid or gas size, and a ReverseUP
' row triggers a second pass keyed on PMV kits. Branch-to-branch sizes are finally capped by the
' main tube's base pipes, and the renewal path also records standard sizes and SameMainPipe flags.
Imports VALVIRIO.MultiLanguageControl.Utility
Imports VALVIRIO.MultiLanguageUtility
Imports VALVIRIO.SystemDrawing.Drawing
Imports VALVIRIO.Utility
Imports OBDALIA.Common.Extensions
Imports OBDALIA.Common.Utility
Imports OBDALIA.Constants

Partial Public Class TubingSystem
    Inherits DocumentDataCountKeyObjectItemBase(Of VALVIRIO.SystemDrawing.Model.TubingSystems, VALVIRIO.SystemDrawing.Model.TubingSystem)

#Region "配管寸法を容量基準で決める"
    ''' <summary>
    ''' 容量基準で縦配管の継手を決めます。
    ''' 
    ''' 室内機の場合:
    ''' ①室内機接続定数の接続容量で判断する(Piping_IndoorunitConnect_Rank)
    ''' ②室内機の括りは、冷蔵ユニット伝播接続本数 - 冷蔵ユニットDX用伝播接続本数が「１より大きい」であること
    ''' 
    ''' 室内機以外の場合:
    ''' 「配管寸法選択表(kW)」シートの値を使う
    ''' ※決められた縦配管の容量より空調能力の合計容量が小さい場合、制限径があればそれを使用する
    ''' </summary>
    ''' <param name="tb">被計算配管</param>
    Public Sub SetVerticalTubeSizeKW(ByVal tb As Tube, ByRef tempSize As Tube.PipeSize)

        ' The two classifications decide which Select Case branch below supplies the sizing table
        ' and the capacity.
        Dim upObj As ObjectTypeKeys = ObjectTypeKeys.None
        Dim downObj As ObjectTypeKeys = ObjectTypeKeys.None
        Dim thisRiser As Riser = Nothing
        Dim thisRiserTube As Riser = Nothing
        Dim upObjectOrAccessory As Object = Nothing
        Dim downObjectOrAccessory As Object = Nothing
        ' Stays Nothing when the indoor-unit rank table handles the tube, so the check after the
        ' Select Case ends the sub and neither the kW scan nor the capping runs.
        Dim MainTubePipeingDictionary As SortedDictionary(Of Integer, FixedPipingBase) = Nothing
        ' Stays 0 when the outdoor unit has no master, on the indoor-unit path and for an end cap;
        ' with 0, the first table row with a positive CoolCapacity is the one that matches.
        Dim capacity As Decimal = 0

        ' The riser found from the tube key gives the downward search, and its first InItems entry
        ' gives the upward search; with no InItems the sub returns and leaves tempSize as it came
        ' in.
        thisRiserTube = Me.Risers.SearchRiserFromTube(tb.Key)
        If thisRiserTube.InItems.Count = 0 Then
            Exit Sub
        End If
        thisRiser = CType(thisRiserTube.InItems.Item(0), Riser)
        upObjectOrAccessory = Connection.GetUpperObjectUnitOrAccessory(thisRiser, Nothing)
        downObjectOrAccessory = Connection.GetDownerObjectUnitOrAccessory(thisRiserTube, Nothing)

        ' A 立ち管 on either side is folded into 分岐菅, so a riser-to-riser run is handled by the 分岐菅
        ' cases below.
        upObj = GetObjectType(upObjectOrAccessory)
        downObj = GetObjectType(downObjectOrAccessory)
        If upObj = ObjectTypeKeys.立ち管 Then
            upObj = ObjectTypeKeys.分岐菅
        End If
        If downObj = ObjectTypeKeys.立ち管 Then
            downObj = ObjectTypeKeys.分岐菅
        End If

        Dim thisObjectOrAccessory As Object = tb '右ラインの縦配管に対してもメインが存在した場合は横配管ラインの縦と同じ選択をする
        ' A tube with no InItems starts the capacity sum from the riser tube instead of from the
        ' tube itself.
        If tb.InItems.Count = 0 Then
            thisObjectOrAccessory = thisRiserTube
        End If

        Dim lTubes As New List(Of Tube)
        ' Only the tube list is used here: the renewal checks test lTubes.Contains(tb) to tell
        ' whether the tube belongs to the main line.
        Connection.GetMainTubeLength(Me.MainTube, False, Nothing, lTubes)

        ' Table key precedence, last one wins: system division key, then a nonzero outdoor-master
        ' key, then a nonzero renewal key in renewal mode. For example, division key 1 with master
        ' key 4 gives 4, and renewal mode with a renewal key of 7 turns that into 7.
        Dim selectTable As Integer = _systemDivision.PipingTableKey
        Dim ouMaster As FixedOutdoorUnit = Me.GetSystemOuMaster()
        If ouMaster IsNot Nothing AndAlso ouMaster.PipingTableKey <> 0 Then
            selectTable = ouMaster.PipingTableKey
        End If

        If (_renewalMode AndAlso _systemDivision.PipingTableKey_Renewal <> 0) Then
            selectTable = _systemDivision.PipingTableKey_Renewal
        End If

        ' For the OtherRef renewal type, a tube on the main line takes the division's renewal key
        ' even when _renewalMode is off and even when that key is zero.
        Select Case _jpmini_RenewalType
            Case GlobalModule.JPMini_RenewalType.OtherRef
                If lTubes.Contains(tb) Then
                    selectTable = _systemDivision.PipingTableKey_Renewal
                End If
            Case Else
        End Select

        Dim IsUtypeSystem As Boolean = (_systemDivision IsNot Nothing AndAlso _systemDivision.IsUtypeSystem)

        ' Set only when a U-type system takes a branch-to-branch row whose CoolCapacity is 9999;
        ' the final capping then raises the liquid size back up to the main tube's liquid size.
        Dim IsGreaterMustCapaFor3WayUnit As Boolean = False
        ' Set when the kW scan reaches a ReverseUP row that has both a save length and an H1
        ' limit; the scan then stops without writing sizes, and the PMV pass after it supplies
        ' them.
        Dim changeSizeFlag As Boolean = False
        '室外機の能力を使う(配管寸法選択表(系統名)_室外機.xls)
        Select Case True
            ' Select Case True takes the first case that holds, so an outdoor unit above wins over
            ' an indoor unit below. The many pairwise cases all do the same thing as the two
            ' general cases at the end.
            Case upObj = ObjectTypeKeys.室外機
                ' The main-pipe table is matched against the outdoor master's cooling capacity.
                MainTubePipeingDictionary = FixedDatas.Piping_Mainpipe_kW

                If Not (ouMaster Is Nothing) Then
                    capacity = ouMaster.CoolCapacity
                End If

            Case downObj = ObjectTypeKeys.室内機
                '室内機のサイズの選択方法
                '1.国限定でRank使用
                '2.初期値は定数表の値を使用 冷房能力以下の定格冷房CRでサイズを選択 漏れがある場合は配管寸法選択表(系統名)_分岐～分岐.xls参照
                '3.上記にて漏れがある場合(terminalPipeからの接続コード1,2本設定対応含む)は、配管寸法選択表(系統名)_分岐～分岐.xls参照

                Dim dst As IndoorUnit = CType(downObjectOrAccessory, IndoorUnit)

                ' When this becomes True, the tube uses a kW table, with capacity still 0, instead
                ' of the indoor-unit rank table.
                Dim piping_mainpipe As Boolean = False

                ' Stays 0 without a master, so any default rank row whose CapacityRank is above 0
                ' can match.
                Dim capacityRank As Integer = 0
                If dst.Master(False) IsNot Nothing Then
                    capacityRank = dst.Master(False).CapacityRank
                    If dst.IsDxKit Then
                        '蒸発器対応時
                        Select Case GetBuildRegionKey()
                            Case FirstRegionKeys.NorthAmerica
                                ' In this region a DX kit with CapacityCode of 168 or more, or
                                ' with more than one DX valve, is sized from the main-pipe table.
                                If dst.Master(False).CapacityCode >= 168 OrElse dst.GetDxValveCount() > 1 Then
                                    MainTubePipeingDictionary = FixedDatas.Piping_Mainpipe_kW
                                    piping_mainpipe = True
                                End If
                            ' In these regions an evaporator-type master whose table has DX valve
                            ' connection rows returns at once, so tempSize keeps the value it came
                            ' in with.
                            Case FirstRegionKeys.Europe, FirstRegionKeys.MiddleEast, FirstRegionKeys.Global, FirstRegionKeys.India, FirstRegionKeys.Africa
                                '蒸発器対応時に容量が大きいモデルの場合は小さいものでもプルダウンに載せてほしいと要望あり
                                If dst.Master(False) IsNot Nothing AndAlso dst.Master(False).SpecialActionKey = SpecialActionKeys.蒸発器 AndAlso
                                    FixedDatas.Piping_DxValveConnect.Values.Where(
                                        Function(c) c.PipingTableKey = selectTable).Count > 0 Then

                                    'default選択は蒸発器用なのでそこで抜ける
                                    Exit Sub
                                End If
                                ' More than one DX valve sends the tube to the branch-to-branch
                                ' table.
                                If dst.GetDxValveCount() > 1 Then
                                    MainTubePipeingDictionary = FixedDatas.Piping_BranchToBranch_kW
                                    piping_mainpipe = True
                                End If
                        End Select
                    End If
                End If

                If Not piping_mainpipe Then

                    ' Rows are visited in the dictionary's ascending key order, and only rows of
                    ' the selected table are considered; the first row that qualifies and has both
                    ' sizes positive ends the loop.
                    For Each ist In FixedDatas.Piping_IndoorunitConnect_Rank.Values

                        If ist.PipingTableKey = selectTable Then

                            Dim chklength As Boolean = False
                            Dim fsCheck As Boolean = False

                            ' fsCheck is True only when the unit above is a non-multi FlowSelector
                            ' whose SeriesKey is 3 or 5. In that case only FromFS rows can match;
                            ' otherwise only rows that are not FromFS can.
                            If upObj = ObjectTypeKeys.電磁弁 Then
                                Dim upFlowSel As FlowSelector = CType(upObjectOrAccessory, FlowSelector)
                                If upFlowSel.Master IsNot Nothing AndAlso Not upFlowSel.Master.IsMulti Then
                                    If upFlowSel.Master.SeriesKey = 3 OrElse upFlowSel.Master.SeriesKey = 5 Then
                                        fsCheck = True
                                    End If
                                End If
                            End If
                            ' Connected tube length between the indoor unit and the object above
                            ' it, used against the row's CheckLength.
                            Dim lngth As Decimal = Connection.GetTopConnectedTubeLength(downObjectOrAccessory, upObjectOrAccessory, False, Nothing)
                            ' Only default rows qualify, and the unit's rank must be below the
                            ' row's rank. With a nonzero CheckLength, a CheckOver row applies when
                            ' the measured length exceeds it, and a non-CheckOver row applies when
                            ' the length does not. Example: CheckLength 15 with a measured length
                            ' of 20 lets a CheckOver row of rank 5 match a unit of rank 3; a
                            ' length of 10 lets only the non-CheckOver row match.
                            If (fsCheck AndAlso ist.FromFS) OrElse (Not fsCheck AndAlso Not ist.FromFS) Then
                                If ist.IsDefault Then
                                    If ist.CheckLength <> 0 Then
                                        If ist.CheckLength < lngth Then
                                            If (ist.CheckOver AndAlso capacityRank < ist.CapacityRank) Then
                                                chklength = True
                                            End If
                                        ElseIf Not ist.CheckOver AndAlso capacityRank < ist.CapacityRank Then
                                            chklength = True
                                        End If
                                    Else
                                        If capacityRank < ist.CapacityRank Then
                                            chklength = True
                                        End If
                                    End If
                                End If
                            End If
                            ' A cooling-only indoor unit on a three-way tube turns the tube into a
                            ' two-way tube. This change stays on tb even if the row's sizes are
                            ' zero and the search goes on.
                            If chklength Then
                                If tb.Type = GlobalModule.TubeTypes._3Way AndAlso CType(downObjectOrAccessory, IndoorUnit).IsCoolingOnly Then
                                    tb.Type = GlobalModule.TubeTypes._2Way
                                End If
                                ' A row with a zero gas or liquid size is passed over, and the
                                ' loop tries the next row.
                                If 0 < ist.GasPipesize AndAlso 0 < ist.Liquidsize Then

                                    If _systemDivision IsNot Nothing Then
                                        ' AndAlso binds tighter than OrElse, so the main-line test
                                        ' qualifies only isRenewalMainPipeOnly; IsRenewal or
                                        ' _renewalMode on its own is enough.
                                        If (_systemDivision.IsRenewal OrElse _renewalMode OrElse _systemDivision.isRenewalMainPipeOnly(_jpmini_RenewalType) AndAlso lTubes.Contains(tb)) Then
                                            If ist.IsDefault Then
                                                If Not tb.Renewal_ManualSized Then
                                                    ' In renewal the sizes are written only for an
                                                    ' automatically sized tube whose base pipes are both
                                                    ' unset or whose diameter is standard. The standard
                                                    ' sizes are recorded in every case, and the sub
                                                    ' returns at once.
                                                    If (tb.BasePipes.Gaz = 0 AndAlso tb.BasePipes.Liquid = 0) OrElse tb.DiameterIsStandard Then
                                                        tempSize.Gaz = ist.GasPipesize
                                                        tempSize.Liquid = ist.Liquidsize
                                                    End If
                                                End If
                                                tb.StandardGasPipeSize = ist.GasPipesize
                                                tb.StandardLiquidPipeSise = ist.Liquidsize
                                                tb.IsSelectedByKW = True
                                                Exit Sub
                                            End If
                                        End If
                                    End If
                                    ' chklength is only set for default rows, so this always
                                    ' applies. After Exit For, MainTubePipeingDictionary is still
                                    ' Nothing and the sub ends at the Nothing check.
                                    If ist.IsDefault Then
                                        tempSize.Gaz = ist.GasPipesize
                                        tempSize.Liquid = ist.Liquidsize
                                        tb.IsSelectedByKW = True
                                    End If

                                    Exit For
                                End If
                            End If
                        End If
                    Next
                End If

            ' For branch, header, valve and shut-off pairs, the capacity is the summed cooling kW
            ' of the indoor units found below the start object.
            Case upObj = ObjectTypeKeys.分岐菅 AndAlso downObj = ObjectTypeKeys.分岐菅
                MainTubePipeingDictionary = FixedDatas.Piping_BranchToBranch_kW

                capacity = _connection.GetBottomConnectedIndoorUnitsCapacity(thisObjectOrAccessory, CapacityKinds.BykW, CoolHeatKeys.冷房, Nothing)

            Case upObj = ObjectTypeKeys.分岐菅 AndAlso downObj = ObjectTypeKeys.ヘッダー
                MainTubePipeingDictionary = FixedDatas.Piping_BranchToBranch_kW

                capacity = _connection.GetBottomConnectedIndoorUnitsCapacity(thisObjectOrAccessory, CapacityKinds.BykW, CoolHeatKeys.冷房, Nothing)

            Case upObj = ObjectTypeKeys.ヘッダー AndAlso downObj = ObjectTypeKeys.ヘッダー
                MainTubePipeingDictionary = FixedDatas.Piping_BranchToBranch_kW

                capacity = _connection.GetBottomConnectedIndoorUnitsCapacity(thisObjectOrAccessory, CapacityKinds.BykW, CoolHeatKeys.冷房, Nothing)

            Case upObj = ObjectTypeKeys.ヘッダー AndAlso downObj = ObjectTypeKeys.分岐菅
                MainTubePipeingDictionary = FixedDatas.Piping_BranchToBranch_kW

                capacity = _connection.GetBottomConnectedIndoorUnitsCapacity(thisObjectOrAccessory, CapacityKinds.BykW, CoolHeatKeys.冷房, Nothing)

            Case upObj = ObjectTypeKeys.分岐菅 AndAlso downObj = ObjectTypeKeys.電磁弁
                MainTubePipeingDictionary = FixedDatas.Piping_BranchToBranch_kW

                capacity = _connection.GetBottomConnectedIndoorUnitsCapacity(thisObjectOrAccessory, CapacityKinds.BykW, CoolHeatKeys.冷房, Nothing)
            Case upObj = ObjectTypeKeys.ヘッダー AndAlso downObj = ObjectTypeKeys.電磁弁
                MainTubePipeingDictionary = FixedDatas.Piping_BranchToBranch_kW

                capacity = _connection.GetBottomConnectedIndoorUnitsCapacity(thisObjectOrAccessory, CapacityKinds.BykW, CoolHeatKeys.冷房, Nothing)

            Case upObj = ObjectTypeKeys.電磁弁 AndAlso downObj = ObjectTypeKeys.分岐菅
                MainTubePipeingDictionary = FixedDatas.Piping_BranchToBranch_kW

                capacity = _connection.GetBottomConnectedIndoorUnitsCapacity(thisObjectOrAccessory, CapacityKinds.BykW, CoolHeatKeys.冷房, Nothing)

            Case upObj = ObjectTypeKeys.電磁弁 AndAlso downObj = ObjectTypeKeys.ヘッダー
                MainTubePipeingDictionary = FixedDatas.Piping_BranchToBranch_kW

                capacity = _connection.GetBottomConnectedIndoorUnitsCapacity(thisObjectOrAccessory, CapacityKinds.BykW, CoolHeatKeys.冷房, Nothing)

            Case upObj = ObjectTypeKeys.分岐菅 AndAlso downObj = ObjectTypeKeys.シャットオフバルブ
                MainTubePipeingDictionary = FixedDatas.Piping_BranchToBranch_kW

                capacity = _connection.GetBottomConnectedIndoorUnitsCapacity(thisObjectOrAccessory, CapacityKinds.BykW, CoolHeatKeys.冷房, Nothing)

            Case upObj = ObjectTypeKeys.ヘッダー AndAlso downObj = ObjectTypeKeys.シャットオフバルブ
                MainTubePipeingDictionary = FixedDatas.Piping_BranchToBranch_kW

                capacity = _connection.GetBottomConnectedIndoorUnitsCapacity(thisObjectOrAccessory, CapacityKinds.BykW, CoolHeatKeys.冷房, Nothing)

            Case upObj = ObjectTypeKeys.シャットオフバルブ AndAlso downObj = ObjectTypeKeys.分岐菅
                MainTubePipeingDictionary = FixedDatas.Piping_BranchToBranch_kW

                capacity = _connection.GetBottomConnectedIndoorUnitsCapacity(thisObjectOrAccessory, CapacityKinds.BykW, CoolHeatKeys.冷房, Nothing)

            Case upObj = ObjectTypeKeys.シャットオフバルブ AndAlso downObj = ObjectTypeKeys.ヘッダー
                MainTubePipeingDictionary = FixedDatas.Piping_BranchToBranch_kW

                capacity = _connection.GetBottomConnectedIndoorUnitsCapacity(thisObjectOrAccessory, CapacityKinds.BykW, CoolHeatKeys.冷房, Nothing)

            ' An end cap has nothing below it, so capacity 0 makes the first positive-capacity
            ' branch row match.
            Case downObj = ObjectTypeKeys.エンドキャップ
                MainTubePipeingDictionary = FixedDatas.Piping_BranchToBranch_kW
                capacity = 0

            Case downObj <> 0 AndAlso upObj <> 0
                MainTubePipeingDictionary = FixedDatas.Piping_BranchToBranch_kW

                capacity = _connection.GetBottomConnectedIndoorUnitsCapacity(thisObjectOrAccessory, CapacityKinds.BykW, CoolHeatKeys.冷房, Nothing)

            Case Else
                MainTubePipeingDictionary = FixedDatas.Piping_BranchToBranch_kW

                capacity = _connection.GetBottomConnectedIndoorUnitsCapacity(thisObjectOrAccessory, CapacityKinds.BykW, CoolHeatKeys.冷房, Nothing)

        End Select

        ' Rounds to two decimals, away from zero at midpoints: 12.345 becomes 12.35 and 12.344
        ' becomes 12.34. This runs before the strict comparison with the row capacities.
        capacity = System.Math.Round(capacity, 2, MidpointRounding.AwayFromZero)


        If MainTubePipeingDictionary Is Nothing Then Exit Sub

        Dim reverseUpCoolCapacity As Decimal = 0

        ' A row matches only when its CoolCapacity is strictly above the capacity. Example: with
        ' rows of 14, 22.4 and 28 in key order and a capacity of 22.4, the row of 28 is chosen.
        For Each items In MainTubePipeingDictionary.Values

            If items.PipingTableKey = selectTable Then

                Dim conditionCoolCapacity As Double = 0

                conditionCoolCapacity = items.CoolCapacity

                If conditionCoolCapacity > 0 AndAlso CDbl(capacity) < conditionCoolCapacity Then

                    ' The ReverseUP check comes before the tube-type checks, so such a row stops
                    ' the scan for two-way and three-way tubes alike.
                    If items.ReverseUP AndAlso items.RefrigerantSaveLength <> 0 AndAlso items.RefrigerantSaveH1 <> 0 Then

                        '-------------------------配管寸法選択にてprevUPのルールがある個所-----------------------------
                        changeSizeFlag = True
                        reverseUpCoolCapacity = items.CoolCapacity
                        '--------------------------------------------------------------------------------------------
                        Exit For
                    End If


                    ' Two-way tubes need positive gas and liquid sizes; a row lacking them is
                    ' passed over.
                    If tb.Type = GlobalModule.TubeTypes._2Way Then

                        If 0 < items.GasPipesize AndAlso 0 < items.Liquidsize Then

                            If items.IsDefault Then

                                ' Same renewal test as on the rank path. Sizes are written only
                                ' for an automatically sized tube with unset base pipes or a
                                ' standard diameter, and the standard sizes are stored either way.
                                If _systemDivision IsNot Nothing AndAlso
                                    (_systemDivision.IsRenewal OrElse _renewalMode OrElse _systemDivision.isRenewalMainPipeOnly(_jpmini_RenewalType) AndAlso lTubes.Contains(tb)) Then
                                    If Not tb.Renewal_ManualSized Then
                                        If (tb.BasePipes.Gaz = 0 AndAlso tb.BasePipes.Liquid = 0) OrElse tb.DiameterIsStandard Then
                                            tempSize.Gaz = items.GasPipesize
                                            tempSize.Liquid = items.Liquidsize
                                        End If
                                    End If
                                    tb.StandardGasPipeSize = items.GasPipesize
                                    tb.StandardLiquidPipeSise = items.Liquidsize
                                    tb.IsSelectedByKW = True
                                Else
                                    ' Outside renewal, an SHRM_u system skips rows that carry a
                                    ' RealLimitType.
                                    If _systemDivision.SystemCategoryKey = SystemTypeKeys.SHRM_u AndAlso Not items.RealLimitType = Nothing Then
                                        Continue For
                                    End If

                                    tempSize.Gaz = items.GasPipesize
                                    tempSize.Liquid = items.Liquidsize
                                    ' The 9999 branch row sets the flag that the final capping
                                    ' uses to raise the liquid size.
                                    If IsUtypeSystem AndAlso MainTubePipeingDictionary Is FixedDatas.Piping_BranchToBranch_kW AndAlso items.CoolCapacity = 9999 Then
                                        IsGreaterMustCapaFor3WayUnit = True
                                    End If
                                    tb.IsSelectedByKW = True
                                End If
                            Else
                                ' Non-default rows are passed over when the table is either of the
                                ' two kW tables.
                                If MainTubePipeingDictionary Is FixedDatas.Piping_Mainpipe_kW OrElse
                                MainTubePipeingDictionary Is FixedDatas.Piping_BranchToBranch_kW Then
                                    Continue For
                                End If
                                tempSize.Gaz = items.GasPipesize
                                tempSize.Liquid = items.Liquidsize
                                tb.IsSelectedByKW = True
                            End If

                            ' The balance pipe size comes from the chosen row only when the
                            ' outdoor unit is directly above.
                            If upObj = ObjectTypeKeys.室外機 Then
                                Me.BalancePipeSize = items.Balancesize

                            End If

                            '-------------------------冷媒制約追加----------------------------------------
                            If IsRefrigerantSavingRegion() AndAlso 0 <> items.RefrigerantSaveLength AndAlso 0 <> items.RefrigerantSaveH1 AndAlso 0 <> items.RefrigerantSaveLiquidSize Then
                                ' The saving rule applies to RefrigerantSave systems, and to
                                ' Standard systems only when PipeSizeDownSMMSeSTD is set.
                                Dim isTargetSystem As Boolean = False
                                If _systemDivision IsNot Nothing Then
                                    Select Case _systemDivision.SystemSubCategoryKey
                                        Case SystemSubCategoryKeys.Standard
                                            If PipeSizeDownSMMSeSTD Then isTargetSystem = True
                                        Case SystemSubCategoryKeys.RefrigerantSave
                                            isTargetSystem = True
                                        Case Else
                                            '上記以外はOFF
                                    End Select

                                    If isTargetSystem Then
                                        Dim lTubes1 As New List(Of Tube)
                                        ' Any main-line tube of zero length blocks the reduction.
                                        ' Otherwise the liquid size drops to the saving size when
                                        ' the main length and H1 are within the row's limits, and
                                        ' an H1 of -1 or below blocks it as well.
                                        Dim limitLength As Decimal = _connection.GetMainTubeLength(_mainTube, False, Nothing, lTubes1)
                                        If Not (From item In lTubes1 Where item.Length = 0).Any AndAlso
                                            limitLength <= items.RefrigerantSaveLength Then

                                            Dim limitH1 As Decimal = GetElevDiff_H1()
                                            If limitH1 > -1D AndAlso limitH1 <= items.RefrigerantSaveH1 Then
                                                tempSize.Liquid = items.RefrigerantSaveLiquidSize
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                            '-------------------------冷媒制約追加----------------------------------------

                            If PipeSizedownSMMSu OrElse
                                PipeSizeDownR32JP Then
                                ' For these flags only the main length is checked against the
                                ' row's save length; H1 is not used.
                                If 0 <> items.RefrigerantSaveLength AndAlso 0 <> items.RefrigerantSaveLiquidSize Then
                                    If _connection.GetMainTubeLength(_mainTube, False, Nothing, Nothing) <= items.RefrigerantSaveLength Then
                                        tempSize.Liquid = items.RefrigerantSaveLiquidSize
                                    End If
                                End If
                            End If

                            ' Here the main length is measured with the second argument True. If
                            ' it exceeds the save length, the loop moves on, and the next
                            ' qualifying row overwrites the sizes already written. Example: a main
                            ' length of 60 against a limit of 50 passes on to the next row.
                            If IsEur_SD_CNC AndAlso MainTubePipeingDictionary Is FixedDatas.Piping_Mainpipe_kW AndAlso 0 <> items.RefrigerantSaveLength Then
                                If _connection.GetMainTubeLength(_mainTube, True, Nothing, Nothing) > items.RefrigerantSaveLength Then
                                    Continue For
                                End If
                            End If

                            ' R32JP main pipes use their own main length. The liquid and gas sizes
                            ' are each reduced when that length is within the row's save length or
                            ' gas sizedown length.
                            If PipeSizeDownR32JP AndAlso MainTubePipeingDictionary Is FixedDatas.Piping_Mainpipe_kW Then
                                Dim length_ As Decimal = GetMainLength_R32JP()
                                If 0 <> items.RefrigerantSaveLength AndAlso 0 <> items.RefrigerantSaveLiquidSize AndAlso length_ <= items.RefrigerantSaveLength Then
                                    tempSize.Liquid = items.RefrigerantSaveLiquidSize
                                End If
                                If 0 <> items.SizedownGasLength AndAlso 0 <> items.SizedownGas AndAlso length_ <= items.SizedownGasLength Then
                                    tempSize.Gaz = items.SizedownGas
                                End If
                            End If

                            ' For SM_MiniR32_1fan main pipes, the loop stops only when H1 and the
                            ' main length are within the row's limits, where a zero limit means no
                            ' check. Otherwise the next row overwrites the sizes; every other case
                            ' stops at the first match.
                            If MainTubePipeingDictionary Is FixedDatas.Piping_Mainpipe_kW AndAlso
                                _systemDivision IsNot Nothing AndAlso _systemDivision.SystemCategoryKey = SystemTypeKeys.SM_MiniR32_1fan Then
                                If (0 = items.RefrigerantSaveH1 OrElse GetElevDiff_H1() <= items.RefrigerantSaveH1) AndAlso
                                    (0 = items.RefrigerantSaveLength OrElse
                                    _mainTube Is Nothing OrElse
                                    _connection.GetMainTubeLength(_mainTube, False, Nothing, Nothing) <= items.RefrigerantSaveLength) Then
                                    Exit For
                                End If
                            Else
                                Exit For
                            End If

                        Else
                            ' A row with a zero gas or liquid size is passed over, and the loop
                            ' tries the next row.
                            Continue For
                        End If
                    ElseIf tb.Type = GlobalModule.TubeTypes._3Way Then
                        ' Three-way tubes need all three sizes positive.
                        If Not (0 < items.GasPipesize AndAlso 0 < items.Liquidsize AndAlso 0 < items.DischargeSize) Then Continue For
                        If items.IsDefault Then
                            ' The three-way renewal test has neither the main-line-only case nor
                            ' the manual-size check. Any one unset base size is enough for the
                            ' sizes to be overwritten.
                            If _systemDivision IsNot Nothing AndAlso (_systemDivision.IsRenewal OrElse _renewalMode) Then

                                If tb.BasePipes.Gaz = 0 OrElse tb.BasePipes.Discharge = 0 OrElse tb.BasePipes.Liquid = 0 OrElse tb.DiameterIsStandard Then
                                    tempSize.Gaz = items.GasPipesize
                                    tempSize.Discharge = items.DischargeSize
                                    tempSize.Liquid = items.Liquidsize
                                End If
                                tb.StandardGasPipeSize = items.GasPipesize
                                tb.StandardDisPipeSize = items.DischargeSize
                                tb.StandardLiquidPipeSise = items.Liquidsize
                                tb.IsSelectedByKW = True
                            Else
                                tempSize.Gaz = items.GasPipesize
                                tempSize.Liquid = items.Liquidsize
                                tempSize.Discharge = items.DischargeSize
                                tb.IsSelectedByKW = True
                            End If
                        Else
                            ' Non-default rows are passed over for both kW tables, as on the
                            ' two-way path.
                            If MainTubePipeingDictionary Is FixedDatas.Piping_Mainpipe_kW OrElse
                                MainTubePipeingDictionary Is FixedDatas.Piping_BranchToBranch_kW Then Continue For
                            tempSize.Gaz = items.GasPipesize
                            tempSize.Discharge = items.DischargeSize
                            tempSize.Liquid = items.Liquidsize
                            tb.IsSelectedByKW = True
                        End If

                        ' The balance pipe size is set only when the outdoor unit is directly
                        ' above.
                        If upObj = ObjectTypeKeys.室外機 Then
                            Me.BalancePipeSize = items.Balancesize

                        End If

                        '-------------------------冷媒制約追加----------------------------------------
                        If IsRefrigerantSavingRegion AndAlso _refrigerantSaveForSHRMe AndAlso
                           0 <> items.RefrigerantSaveLength AndAlso 0 <> items.RefrigerantSaveH1 AndAlso 0 <> items.RefrigerantSaveLiquidSize Then
                            ' For three-way tubes the saving rule also requires
                            ' _refrigerantSaveForSHRMe; the zero-length and H1 checks match the
                            ' two-way rule.
                            Dim lTubes2 As New List(Of Tube)
                            Dim limitLength As Decimal = _connection.GetMainTubeLength(_mainTube, False, Nothing, lTubes2)
                            If Not (From item In lTubes2 Where item.Length = 0).Any AndAlso
                                limitLength <= items.RefrigerantSaveLength Then
                                Dim limitH1 As Decimal = GetElevDiff_H1()
                                If limitH1 > -1D AndAlso limitH1 <= items.RefrigerantSaveH1 Then tempSize.Liquid = items.RefrigerantSaveLiquidSize
                            End If
                        End If

                        ' For SHRM_u main pipes the loop always ends inside this block, so the
                        ' length-only reduction below does not run for them.
                        If isSHRM_u AndAlso MainTubePipeingDictionary Is FixedDatas.Piping_Mainpipe_kW Then
                            ' The first main-pipe row in key order with the same table and
                            ' capacity is looked up. items itself meets this filter, so a row is
                            ' always found, although it may be an earlier row than items. A zero
                            ' size in it keeps the sizes already written.
                            If IsSHRM_u_MainpiprSizeup() Then
                                '既に取得済みのMainTubePipeingDictionaryの中から、能力一致の娘が
                                '存在した場合それを使う
                                Dim mainItem As FixedPipingBase =
                                        (From listItem As KeyValuePair(Of Integer, FixedPipingBase) In FixedDatas.Piping_Mainpipe_kW
                                        Where listItem.Value.PipingTableKey = selectTable AndAlso listItem.Value.CoolCapacity = items.CoolCapacity).FirstOrDefault().Value
                                If mainItem IsNot Nothing Then
                                    If mainItem.GasPipesize = 0 OrElse
                                        mainItem.DischargeSize = 0 OrElse
                                        mainItem.Liquidsize = 0 Then
                                        Exit For
                                    Else
                                        tempSize.Gaz = mainItem.GasPipesize
                                        tempSize.Discharge = mainItem.DischargeSize
                                        tempSize.Liquid = mainItem.Liquidsize
                                        Exit For
                                    End If
                                End If
                            ElseIf PipeSizeDown_SHRM_u Then
                                If 0 <> items.RefrigerantSaveLength AndAlso
                                    0 <> items.RefrigerantSaveH1 AndAlso
                                    0 <> items.RefrigerantSaveLiquidSize Then
                                    ' The stored SHRM_u saving check result is compared with the
                                    ' row's H1 limit, and the tube's own length, not the main
                                    ' length, is compared with the save length.
                                    Dim chkItem As New SystemCheckList.CheckItem
                                    If ErrorCheckClass.Results.GetItemByItemKey(ErrorCheckClass.Results.SystemCheckKeys.SHRM_u_RefrigerantSaving, chkItem) Then
                                        If chkItem.Value <= items.RefrigerantSaveH1 AndAlso
                                            tb.Length <= items.RefrigerantSaveLength Then
                                            tempSize.Liquid = items.RefrigerantSaveLiquidSize
                                            Exit For
                                        End If
                                    End If
                                End If
                            End If
                            Exit For
                        End If

                        ' Same length-only liquid reduction as on the two-way path.
                        If (PipeSizedownSMMSu OrElse
                            PipeSizeDownR32JP) AndAlso
                            (0 <> items.RefrigerantSaveLength AndAlso
                             0 <> items.RefrigerantSaveLiquidSize) Then
                            If _connection.GetMainTubeLength(_mainTube, False, Nothing, Nothing) <= items.RefrigerantSaveLength Then
                                tempSize.Liquid = items.RefrigerantSaveLiquidSize
                            End If
                        End If
                        ' Three-way tubes always stop at the first row that qualifies.
                        Exit For
                    End If

                End If
            End If
        Next

        ' Nothing compares as zero for a Decimal, so this needs a nonzero ReverseUP capacity; the
        ' scan already required that capacity to be positive.
        If changeSizeFlag AndAlso Not reverseUpCoolCapacity = Nothing Then
            ' lvm is True when at least one PMV kit exists.
            Dim lvm As Boolean = _pmvKits.Any
            ' Rows of the selected table with the ReverseUP row's capacity are picked by
            ' whether their prevUP matches the presence of any PMV kit.
            Dim pmv As IEnumerable(Of FixedPipingBase) =
                    MainTubePipeingDictionary.Values.Where(
                        Function(h) h.PipingTableKey = selectTable AndAlso h.CoolCapacity = reverseUpCoolCapacity AndAlso h.PMV = lvm)
            If pmv.Any Then
                Dim ltube As New List(Of Tube)
                ' This pass measures the main length with the second argument True.
                Dim tubelth As Decimal = _connection.GetMainTubeLength(_mainTube, True, Nothing, ltube)

                ' When any main-line tube has zero length, the first PMV row's gas size and saving
                ' liquid size are used without checking any limits.
                If (From item In ltube Where item.Length = 0).Any Then
                    tempSize.Gaz = pmv.First.GasPipesize
                    tempSize.Liquid = pmv.First.RefrigerantSaveLiquidSize
                Else
                    ' When H1 is -1 or below, tempSize is left unchanged.
                    Dim h1 As Decimal = GetElevDiff_H1()
                    If h1 > -1 Then
                        ' Each row writes its sizes in turn. The first row within both the length
                        ' and H1 limits also takes its saving liquid size and stops the loop. If
                        ' no row fits, the last row's normal sizes remain; for example, limits of
                        ' 30 and 50 against a length of 70 leave the second row's sizes.
                        For Each item In pmv
                            tempSize.Gaz = item.GasPipesize
                            tempSize.Liquid = item.Liquidsize

                            If tubelth <= item.RefrigerantSaveLength AndAlso
                           h1 <= item.RefrigerantSaveH1 Then
                                tempSize.Liquid = item.RefrigerantSaveLiquidSize
                                Exit For
                            End If
                        Next
                    End If
                End If

            End If
        End If

        ' In renewal, the SameMainPipe flags are reset and the sizes are capped only for
        ' branch-to-branch tubes when chkTmpisDefault accepts tempSize and a main tube exists.
        If _systemDivision IsNot Nothing AndAlso (_systemDivision.IsRenewal OrElse _renewalMode) Then
            If MainTubePipeingDictionary Is FixedDatas.Piping_BranchToBranch_kW AndAlso
                chkTmpisDefault(tempSize, tb) AndAlso
                _mainTube IsNot Nothing Then
                tb.SameMainPipeG_AutoPiping = False
                tb.SameMainPipeL_AutoPiping = False
                tb.SameMainPipeD_AutoPiping = False
                If tb.Renewal_ManualSized Then
                    '更新手動の場合は無し
                Else
                    ' A size larger than the main tube's base size is lowered to that size and
                    ' flagged. Example: gas 19.05 against a main base gas of 15.88 becomes 15.88,
                    ' and SameMainPipeG_AutoPiping is set.
                    If tempSize.Gaz > _mainTube.BasePipes.Gaz Then
                        tempSize.Gaz = _mainTube.BasePipes.Gaz
                        tb.SameMainPipeG_AutoPiping = True
                    End If
                    If tempSize.Liquid > _mainTube.BasePipes.Liquid Then
                        tempSize.Liquid = _mainTube.BasePipes.Liquid
                        tb.SameMainPipeL_AutoPiping = True
                    End If
                    If tb.Type = GlobalModule.TubeTypes._3Way AndAlso tempSize.Discharge > _mainTube.BasePipes.Discharge Then
                        tempSize.Discharge = _mainTube.BasePipes.Discharge
                        tb.SameMainPipeD_AutoPiping = True
                    End If
                End If
            End If
            ' The renewal path always ends here, so the capping below runs only
            ' outside renewal.
            Exit Sub
        End If

        ' Outside renewal the sizes are capped without the SameMainPipe flags.
        If MainTubePipeingDictionary Is FixedDatas.Piping_BranchToBranch_kW AndAlso _mainTube IsNot Nothing Then

            ' The same capping as in renewal, for gas, liquid and, on three-way tubes, discharge,
            ' but without setting any flags.
            If tempSize.Gaz > _mainTube.BasePipes.Gaz Then
                tempSize.Gaz = _mainTube.BasePipes.Gaz
            End If
            If tempSize.Liquid > _mainTube.BasePipes.Liquid Then
                tempSize.Liquid = _mainTube.BasePipes.Liquid
            End If
            If tb.Type = GlobalModule.TubeTypes._3Way AndAlso tempSize.Discharge > _mainTube.BasePipes.Discharge Then
                tempSize.Discharge = _mainTube.BasePipes.Discharge
            End If
            ' The raise runs after the cap, so a flagged tube always ends with the main tube's
            ' liquid size. Example: a liquid of 9.52 below a main liquid of 12.7 becomes 12.7.
            If IsGreaterMustCapaFor3WayUnit Then
                If _mainTube.BasePipes.Liquid > tempSize.Liquid Then
                    tempSize.Liquid = _mainTube.BasePipes.Liquid
                End If
            End If
        End If

    End Sub



#End Region

End Class
