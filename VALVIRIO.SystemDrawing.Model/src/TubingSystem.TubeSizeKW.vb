' Chooses gas, liquid and, for 3-way tubes, discharge diameters for one refrigerant tube and
' writes them into the caller's ByRef PipeSize, usually also setting tb.IsSelectedByKW. The object
' types at both ends of the tube decide which capacity-keyed fixed table to use and which capacity
' figure to measure against it. The table's rows for the active piping table key are then scanned
' for the first one whose cooling capacity exceeds that figure, and tubes ending at an indoor unit
' are first tried against a rank-based table. System-specific rules adjust the liquid or gas size
' using main-path length and elevation, and renewal modes record standard sizes on the tube and
' respect manual sizing, while other modes cap branch sizes at the main tube's base pipes. Shared
' state read includes _systemDivision, _mainTube, _connection and _pmvKits, and the method can
' also write BalancePipeSize and the main tube's base gas size.
#Region "Imports"

Imports System.Runtime.InteropServices
Imports ST.Common.BaseClasses
Imports ST.Common.Interfaces
Imports ST.Common.Classes
Imports ST.Common.BaseFunctions
Imports ST.MultiLanguageText
Imports ST.RefProperty
Imports C1.C1Excel
Imports ST.FileServerAccess
Imports System.IO.Compression
Imports ST.HashProperty
Imports System.Runtime.Serialization.Formatters.Binary
Imports ST.StringProperty
Imports ST.IntegerProperty
Imports ST.Common
Imports VALVIRIO.SystemDescription.Model

#End Region

Partial Public Class TubingSystem
    Inherits DocumentDataCountKeyObjectItemBase(Of TubingSystems, TubingSystem)


    ''' <summary>
    ''' Sizes tb from kW capacity tables. Results go into tempSize, not into tb's own pipe fields,
    ''' so the caller decides what to do with them. Many paths return early, and these skip the
    ''' main-tube capping and the roof-top gas step at the end. isBetweenOu forces the
    ''' between-outdoor-units table regardless of what the tube connects.
    ''' </summary>
    Public Sub SetTubeSizeKW(tb As Tube, ByRef tempSize As Tube.PipeSize, Optional ByVal isBetweenOu As Boolean = False)

        '容量自動設定

        If tb.InItems.Count > 1 Then
            ' A tube joined to more than one item on either side is not sized here: tempSize comes
            ' back exactly as passed and no flag on tb changes.
            Exit Sub
        End If

        If tb.OutItems.Count > 1 Then
            Exit Sub

        End If

        If IsIMS Then
            ' IMS systems and, below, large PAC systems are sized by their own routines. This
            ' method then leaves tempSize untouched and returns before every later step.
            SetTubeSizeIMS(tb)
            Exit Sub
        End If

        '110630 IMS対応
        If isLargePAC Then
            SetTubeSizeLargePAC(tb)
            Exit Sub
        End If

        Dim upstreamType As ObjectTypeKeys = ObjectTypeKeys.None
        Dim downstreamType As ObjectTypeKeys = ObjectTypeKeys.None

        Dim upstreamObj As Object = Nothing
        Dim downstreamObj As Object = Nothing

        Dim pipingDiameterTable As SortedDictionary(Of Integer, FixedPipingBase) = Nothing
        Dim capacity As Decimal = 0

        ' Both lookups pass Nothing as the second argument. When no object is found, GetObjectType
        ' is relied on to give ObjectTypeKeys.None, which the renewal check and the final Select
        ' cases test for.
        upstreamObj = Connection.GetUpperObjectUnitOrAccessory(tb, Nothing)
        downstreamObj = Connection.GetDownerObjectUnitOrAccessory(tb, Nothing)

        upstreamType = GetObjectType(upstreamObj)
        downstreamType = GetObjectType(downstreamObj)

        ' Folding 立ち管 into 分岐菅 on both ends lets every branch-pair case below serve vertical pipes
        ' without listing them separately.
        If upstreamType = ObjectTypeKeys.立ち管 Then
            upstreamType = ObjectTypeKeys.分岐菅
        End If

        If downstreamType = ObjectTypeKeys.立ち管 Then
            downstreamType = ObjectTypeKeys.分岐菅
        End If

        ' The table key is resolved in three steps, and the later one wins. With a division key of
        ' 10, an outdoor-unit master key of 20 and, in renewal mode, a renewal key of 30, the
        ' result is 30. Without renewal mode it is 20, and with an outdoor-unit key of 0 it stays
        ' 10.
        Dim pipingTabelKey As Integer = _systemDivision.PipingTableKey

        Dim systemOu As FixedOutdoorUnit = GetSystemOuMaster()
        If systemOu IsNot Nothing AndAlso systemOu.PipingTableKey <> 0 Then
            pipingTabelKey = systemOu.PipingTableKey
        End If

        If _renewalMode AndAlso _systemDivision.PipingTableKey_Renewal <> 0 Then
            pipingTabelKey = _systemDivision.PipingTableKey_Renewal
        End If

        ' In any renewal variant, a tube with no recognised object at either end gets all three
        ' sizes set to 0 and no table lookup is done.
        If _systemDivision IsNot Nothing AndAlso (_systemDivision.IsRenewal OrElse _renewalMode OrElse _systemDivision(_jpmini_RenewalType)) Then
            If upstreamType = ObjectTypeKeys.None AndAlso downstreamType = ObjectTypeKeys.None Then
                tempSize.Gaz = 0
                tempSize.Discharge = 0
                tempSize.Liquid = 0
                Exit Sub
            End If
        End If
        Dim mtList As New List(Of Tube)

        ' Only the tube list filled by this call is used. It holds the main-path tubes, which
        ' later decide whether renewal rules and the renewal table key apply to tb.
        Call Connection.GetMainTubeLength(MainTube, False, Nothing, mtList)

        ' For the OtherRef renewal type, tubes on the main path use the division's renewal table
        ' key, overriding the key chosen above.
        Select Case _jpmini_RenewalType
            Case JPMini_RenewalType.OtherRef

                If mtList.Contains(tb) Then
                    pipingTabelKey = _systemDivision.PipingTableKey_Renewal
                End If
        End Select

        Dim chkSVasIu_1on1 As Boolean = False
        Dim topIuInvalid As IndoorUnit = Nothing
        Dim topIuLength As Decimal = 0

        ' The three trailing variables are read afterwards as this check's outcome. chkSVasIu_1on1
        ' reroutes shut-off-valve tubes to the indoor-unit case, where topIuInvalid stands in for
        ' the indoor unit and topIuLength for the tube length.
        Call CheckSVconnectIU_1on1(tb, upstreamObj, downstreamObj, downstreamType, chkSVasIu_1on1, topIuInvalid, topIuLength)

        ' These two flags are set only in the 分岐菅 to 電磁弁 case and are consulted only by the 3-way
        ' row filter further down, where size-down takes precedence over size-up.
        Dim sizeDown_SHRMu As Boolean = False
        Dim sizeup_SHRMu As Boolean = False

        If isBetweenOu Then
            pipingDiameterTable = FixedDatas.Piping_BetweenOutdoorunits_kW
            ' Between outdoor units, the capacity is the cooling kW of the outdoor units connected
            ' above the tube.
            capacity = _connection.GetTopConnectedOutdoorUnitsCapacity(tb, CapacityKinds.BykW, CoolHeatKeys.冷房, Nothing)
        Else
            ' Select Case True runs only the first case whose condition holds, so order matters.
            ' An outdoor-connect tube never reaches the main-tube case, and the indoor-unit case
            ' sees only tubes that no earlier branch-pair case caught.
            Select Case True

                Case tb.IsOuConnect

                    pipingDiameterTable = FixedDatas.Piping_OutdoorunitConnects_kW
                    ' upstreamObj must be an OutdoorUnit here; CType throws otherwise.
                    capacity = CType(upstreamObj, OutdoorUnit).Master.CoolCapacity

                Case tb.IsMainTube OrElse upstreamType = ObjectTypeKeys.室外機

                    ' Main pipes are sized against the system outdoor unit's cooling capacity. It
                    ' stays 0 when there is no master, and 0 selects the first row with a positive
                    ' capacity.
                    pipingDiameterTable = FixedDatas.Piping_Mainpipe_kW

                    Dim systemOuMs As FixedOutdoorUnit = GetSystemOuMaster()
                    If systemOuMs IsNot Nothing Then
                        capacity = systemOuMs.CoolCapacity
                    End If
                    '111028 MiNi-SMMSで1つの主管から複数の室内機に接続している場合にサイズがダウンしないバグ修正
                    If _systemDivision IsNot Nothing AndAlso _systemDivision.SystemCategoryKey = SystemTypeKeys.MiNi_SMMS_7 _
                        AndAlso _outdoorUnits.Count = 1 AndAlso _indoorUnits.Count = 1 _
                        AndAlso downstreamType = ObjectTypeKeys.室内機 Then

                        ' For a one-outdoor, one-indoor MiNi SMMS system, capacity becomes the
                        ' indoor unit's CapacityRank and is compared against each rank-table row's
                        ' CoolCapacity. The first row of this key with a larger value and both
                        ' sizes set gives a 2-way result and returns. If no row matches, the rank
                        ' value is left as capacity for the main-pipe table lookup below.
                        capacity = CType(downstreamObj, IndoorUnit).Master.CapacityRank

                        For Each pipingData As FixedPiping_IndoorunitConnect In FixedDatas.Piping_IndoorunitConnect_Rank.Values

                            If pipingData.PipingTableKey = pipingTabelKey Then
                                If capacity < pipingData.CoolCapacity Then
                                    If pipingData.GasPipesize > 0 AndAlso pipingData.Liquidsize > 0 Then
                                        tb.Type = TubeTypes._2Way
                                        tempSize.Gaz = pipingData.GasPipesize
                                        tempSize.Liquid = pipingData.Liquidsize

                                        tb.IsSelectedByKW = True

                                        Exit Sub
                                    End If
                                End If
                            End If
                        Next
                    End If

                ' Every pairing of branch, header, solenoid valve and shut-off valve here uses the
                ' branch-to-branch table with the ByMaxkW total of the indoor units below. Only
                ' the final two fallback cases use BykW instead.
                Case upstreamType = ObjectTypeKeys.分岐菅 AndAlso downstreamType = ObjectTypeKeys.分岐菅

                    pipingDiameterTable = FixedDatas.Piping_BranchToBranch_kW
                    capacity = _connection.GetBottomConnectedIndoorUnitsCapacity(tb, CapacityKinds.ByMaxkW, CoolHeatKeys.冷房, Nothing)

                Case upstreamType = ObjectTypeKeys.分岐菅 AndAlso downstreamType = ObjectTypeKeys.ヘッダー

                    pipingDiameterTable = FixedDatas.Piping_BranchToBranch_kW
                    capacity = _connection.GetBottomConnectedIndoorUnitsCapacity(tb, CapacityKinds.ByMaxkW, CoolHeatKeys.冷房, Nothing)
                Case upstreamType = ObjectTypeKeys.ヘッダー AndAlso downstreamType = ObjectTypeKeys.ヘッダー

                    pipingDiameterTable = FixedDatas.Piping_BranchToBranch_kW
                    capacity = _connection.GetBottomConnectedIndoorUnitsCapacity(tb, CapacityKinds.ByMaxkW, CoolHeatKeys.冷房, Nothing)

                Case upstreamType = ObjectTypeKeys.ヘッダー AndAlso downstreamType = ObjectTypeKeys.分岐菅

                    pipingDiameterTable = FixedDatas.Piping_BranchToBranch_kW
                    capacity = _connection.GetBottomConnectedIndoorUnitsCapacity(tb, CapacityKinds.ByMaxkW, CoolHeatKeys.冷房, Nothing)

                Case upstreamType = ObjectTypeKeys.分岐菅 AndAlso downstreamType = ObjectTypeKeys.電磁弁

                    pipingDiameterTable = FixedDatas.Piping_BranchToBranch_kW
                    capacity = _connection.GetBottomConnectedIndoorUnitsCapacity(tb, CapacityKinds.ByMaxkW, CoolHeatKeys.冷房, Nothing)

                    ' Only this pairing computes the SHRM-u size-down and size-up flags, so only
                    ' tubes running from a branch into a solenoid valve can be limited to the
                    ' SHRMu_Sizedown or SHRMu_Sizeup rows.
                    sizeDown_SHRMu = CheckBtoBSizedown_SHRMu(tb, pipingTabelKey, True)
                    sizeup_SHRMu = CheckBtoBSizeup_SHRMu(tb)

                Case upstreamType = ObjectTypeKeys.ヘッダー AndAlso downstreamType = ObjectTypeKeys.電磁弁

                    pipingDiameterTable = FixedDatas.Piping_BranchToBranch_kW
                    capacity = _connection.GetBottomConnectedIndoorUnitsCapacity(tb, CapacityKinds.ByMaxkW, CoolHeatKeys.冷房, Nothing)

                Case upstreamType = ObjectTypeKeys.電磁弁 AndAlso downstreamType = ObjectTypeKeys.分岐菅

                    pipingDiameterTable = FixedDatas.Piping_BranchToBranch_kW
                    capacity = _connection.GetBottomConnectedIndoorUnitsCapacity(tb, CapacityKinds.ByMaxkW, CoolHeatKeys.冷房, Nothing)

                Case upstreamType = ObjectTypeKeys.電磁弁 AndAlso downstreamType = ObjectTypeKeys.ヘッダー

                    pipingDiameterTable = FixedDatas.Piping_BranchToBranch_kW
                    capacity = _connection.GetBottomConnectedIndoorUnitsCapacity(tb, CapacityKinds.ByMaxkW, CoolHeatKeys.冷房, Nothing)

                ' The Not chkSVasIu_1on1 guard lets a shut-off valve that feeds a single indoor
                ' unit skip the branch-to-branch sizing. It falls through to the indoor-unit case
                ' instead.
                Case upstreamType = ObjectTypeKeys.分岐菅 AndAlso downstreamType = ObjectTypeKeys.シャットオフバルブ AndAlso Not chkSVasIu_1on1

                    pipingDiameterTable = FixedDatas.Piping_BranchToBranch_kW
                    capacity = _connection.GetBottomConnectedIndoorUnitsCapacity(tb, CapacityKinds.ByMaxkW, CoolHeatKeys.冷房, Nothing)

                Case upstreamType = ObjectTypeKeys.ヘッダー AndAlso downstreamType = ObjectTypeKeys.シャットオフバルブ AndAlso Not chkSVasIu_1on1

                    pipingDiameterTable = FixedDatas.Piping_BranchToBranch_kW
                    capacity = _connection.GetBottomConnectedIndoorUnitsCapacity(tb, CapacityKinds.ByMaxkW, CoolHeatKeys.冷房, Nothing)

                Case upstreamType = ObjectTypeKeys.シャットオフバルブ AndAlso downstreamType = ObjectTypeKeys.分岐菅

                    pipingDiameterTable = FixedDatas.Piping_BranchToBranch_kW
                    capacity = _connection.GetBottomConnectedIndoorUnitsCapacity(tb, CapacityKinds.ByMaxkW, CoolHeatKeys.冷房, Nothing)
                    ''日本向けR32 VRFの場合のみ実装
                    If GetBuildRegionKey() = FirstRegionKeys.Japanese AndAlso isR32VRF Then
                        '上流がSVかさらにその上流の場合は主管扱い
                        Dim sv As ShutoffValve = TryCast(upstreamObj, ShutoffValve)
                        ' For Japanese R32 VRF, a shut-off valve whose single input is the main
                        ' tube makes this tube count as main pipe. The table switches to the
                        ' main-pipe table, and capacity switches to the system outdoor unit's
                        ' cooling capacity when a master exists.
                        If Not sv Is Nothing Then
                            If sv.InItems.Count = 1 Then
                                Dim t As Tube = TryCast(sv.InItems(0), Tube)
                                If Not t Is Nothing AndAlso t.IsMainTube Then
                                    pipingDiameterTable = FixedDatas.Piping_Mainpipe_kW
                                    Dim systemOu2 As FixedOutdoorUnit = GetSystemOuMaster()
                                    If Not systemOu2 Is Nothing Then
                                        capacity = systemOu2.CoolCapacity

                                    End If
                                End If
                            End If
                        End If
                    End If

                Case upstreamType = ObjectTypeKeys.シャットオフバルブ AndAlso downstreamType = ObjectTypeKeys.ヘッダー

                    pipingDiameterTable = FixedDatas.Piping_BranchToBranch_kW
                    capacity = _connection.GetBottomConnectedIndoorUnitsCapacity(tb, CapacityKinds.ByMaxkW, CoolHeatKeys.冷房, Nothing)

                Case downstreamType = ObjectTypeKeys.室内機 OrElse chkSVasIu_1on1

                    ' When the shut-off-valve 1-to-1 check fired, the indoor unit found by that
                    ' check replaces the downstream object, which in that case is a valve and not
                    ' an IndoorUnit.
                    Dim Iu As IndoorUnit = TryCast(downstreamObj, IndoorUnit)
                    If chkSVasIu_1on1 Then
                        Iu = topIuInvalid
                    End If

                    If Iu.Master IsNot Nothing Then
                        ' This capacity is used only if the rank scan below is skipped and a fixed
                        ' table has been assigned. Otherwise pipingDiameterTable stays Nothing and
                        ' the table lookup never runs.
                        capacity = Iu.Master.CoolCapacity
                    End If

                    Dim chkFlexStand As Boolean = False
                    ' chkFlexStand set to True means skip the rank-table scan and size by kW from
                    ' the table chosen here. Flex stands and multi-valve DX kits take this route.
                    If Iu.IsFlexAirStand Then
                        pipingDiameterTable = FixedDatas.Piping_BranchToBranch_kW
                        chkFlexStand = True
                    End If

                    Dim topFs As Boolean = False
                    Dim fsLength As Decimal = 0
                    ' topFs and fsLength come back from this check. When topFs is set and a rank
                    ' row has a nonzero CheckLength, fsLength replaces the measured tube length in
                    ' that row's test.
                    CheckFsToIu_1on1_SHRMu(upstreamObj, downstreamObj, topFs, fsLength)
                    If Iu.IsDxKit Then
                        Select Case GetBuildRegionKey()
                            Case FirstRegionKeys.NorthAmerica
                                ' In North America, a DX kit with CapacityCode under 168 and at
                                ' most one DX valve keeps the ordinary rank scan. Any other DX kit
                                ' is sized from the main-pipe table by its cooling capacity.
                                If Iu.Master.CapacityCode < 168 AndAlso Iu.GetDxValveCount() <= 1 Then

                                    Exit Select
                                End If

                                pipingDiameterTable = FixedDatas.Piping_Mainpipe_kW
                                chkFlexStand = True
                            Case FirstRegionKeys.Europe, FirstRegionKeys.MiddleEast, FirstRegionKeys.[Global], FirstRegionKeys.India, FirstRegionKeys.Africa
                                ' For these regions, a DX_MTM kit returns with tempSize untouched
                                ' whenever the DX-valve table has at least one non-FS row.
                                ' Otherwise, more than one valve moves sizing to the
                                ' branch-to-branch table.
                                If Not Iu.Master Is Nothing AndAlso Iu.Master.SpecialActionKey = SpecialActionKeys.DX_MTM AndAlso FixedDatas.Piping_DxValveConnect.Values.Where(Function(n) n.FromFS = False).Count > 0 Then
                                    Exit Sub
                                End If
                                If Iu.GetDxValveCount() > 1 Then
                                    pipingDiameterTable = FixedDatas.Piping_BranchToBranch_kW
                                    chkFlexStand = True
                                End If
                            Case Else
                        End Select
                    End If

                    Dim uIndex As Integer = 0


                    If Not Iu.Master Is Nothing Then
                        ' uIndex stays 0 without a master, so such a unit matches the first
                        ' qualifying row whose CapacityRank is above 0.
                        uIndex = Iu.Master.CapacityRank
                    End If
                    If chkFlexStand = False Then
                        Dim topTube As Decimal = 0
                        ' Rank rows are walked in dictionary order, and the first row that
                        ' qualifies and has both sizes set ends the whole method. If none
                        ' qualifies, the loop simply finishes.
                        For Each pipingData As FixedPiping_IndoorunitConnect In FixedDatas.Piping_IndoorunitConnect_Rank.Values

                            If pipingData.PipingTableKey = pipingTabelKey Then

                                Dim same As Boolean = False
                                Dim chkF As Boolean = False
                                ' chkF is set only for a non-multi FlowSelector whose SeriesKey is
                                ' 3 or 5. When upstream is 電磁弁, upstreamObj must be a FlowSelector, as
                                ' CType throws otherwise.
                                If upstreamType = ObjectTypeKeys.電磁弁 Then
                                    Dim fs As FlowSelector = CType(upstreamObj, FlowSelector)
                                    If Not fs.Master Is Nothing Then
                                        If Not fs.Master.IsMulti Then

                                            If fs.Master.SeriesKey = 3 OrElse fs.Master.SeriesKey = 5 Then
                                                chkF = True
                                            End If
                                        End If
                                    End If
                                End If

                                ' The length is re-read on every row, so an fsLength substitution
                                ' made for one row does not carry into the next.
                                topTube = Connection.GetTopConnectedTubeLength(downstreamObj, upstreamObj, False, Nothing)

                                If chkSVasIu_1on1 Then
                                    topTube = topIuLength
                                End If

                                ' A row is eligible only when its FromFS flag equals chkF. Rows
                                ' for flow-selector sources are used only after a qualifying
                                ' single FlowSelector, and all other rows only otherwise.
                                If (chkF AndAlso pipingData.FromFS) OrElse (chkF = False AndAlso pipingData.FromFS = False) Then

                                    If pipingData.IsDefault Then

                                        ' Only default rows can match. When CheckLength is
                                        ' nonzero, the length picks the row family. With
                                        ' CheckLength 15, a 20 m tube can match only CheckOver
                                        ' rows and a 10 m tube only non-CheckOver rows, and in
                                        ' either family the unit's rank must be below the row's
                                        ' CapacityRank.
                                        If pipingData.CheckLength <> 0 Then
                                            If topFs Then
                                                topTube = fsLength
                                            End If

                                            If pipingData.CheckLength < topTube Then

                                                If pipingData.CheckOver Then

                                                    If uIndex < pipingData.CapacityRank Then
                                                        same = True

                                                    End If
                                                End If
                                            Else
                                                If pipingData.CheckOver = False Then
                                                    If uIndex < pipingData.CapacityRank Then
                                                        same = True

                                                    End If
                                                End If
                                            End If

                                        Else
                                            If uIndex < pipingData.CapacityRank Then
                                                same = True
                                            End If
                                        End If
                                    End If

                                End If
                                If same Then

                                    ' A cooling-only indoor unit never needs the third pipe, so a
                                    ' matched 3-way tube becomes 2-way before its sizes are taken.
                                    If tb.Type = TubeTypes._3Way AndAlso Iu.IsCoolingOnly Then
                                        tb.Type = TubeTypes._2Way

                                    End If
                                    ' A matched row lacking a gas or liquid size is passed over,
                                    ' and the scan goes on to later rows.
                                    If pipingData.GasPipesize > 0 AndAlso pipingData.Liquidsize > 0 Then

                                        If Not _systemDivision Is Nothing Then
                                            ' Renewal applies when the division is renewal,
                                            ' renewal mode is on, or the JP-mini renewal type is
                                            ' set and tb lies on the main path. Sizes are written
                                            ' only for tubes not manually sized. Because AndAlso
                                            ' binds tighter than OrElse, the base pipes must be
                                            ' all zero, or the diameter must be standard.
                                            If _systemDivision.IsRenewal OrElse _renewalMode OrElse (_systemDivision(_jpmini_RenewalType) AndAlso mtList.Contains(tb)) Then

                                                If pipingData.IsDefault = False Then
                                                    Exit Sub
                                                End If

                                                '20141203 ManualSized変更
                                                If tb.Renewal_ManualSized = False AndAlso (tb.BasePipes.Gaz = 0 AndAlso tb.BasePipes.Liquid = 0 OrElse tb.DiameterIsStandard) Then
                                                    tempSize.Gaz = pipingData.GasPipesize
                                                    tempSize.Liquid = pipingData.Liquidsize
                                                End If

                                                ' In renewal, the table sizes are always recorded as
                                                ' the tube's standard sizes, even when the
                                                ' manual-size rule kept tempSize as passed.
                                                tb.StandardGasPipeSize = pipingData.GasPipesize
                                                tb.StandardLiquidPipeSise = pipingData.Liquidsize
                                                tb.IsSelectedByKW = True
                                                Exit Sub
                                            End If
                                        End If

                                        If pipingData.IsDefault Then
                                            tempSize.Gaz = pipingData.GasPipesize
                                            tempSize.Liquid = pipingData.Liquidsize
                                        End If

                                        tb.IsSelectedByKW = True
                                        '20141203 メインチューブの配管サイズのダウンサイジング・アップサイジングは行わない

                                        If _systemDivision IsNot Nothing AndAlso _systemDivision.IsRenewal = False AndAlso _systemDivision(_jpmini_RenewalType) = False AndAlso _renewalMode = False AndAlso _mainTube IsNot Nothing Then
                                            If tempSize.Gaz > _mainTube.BasePipes.Gaz Then
                                                tempSize.Gaz = _mainTube.BasePipes.Gaz
                                            End If
                                            If tempSize.Liquid > _mainTube.BasePipes.Liquid Then
                                                tempSize.Liquid = _mainTube.BasePipes.Liquid
                                            End If
                                            If tb.Type = TubeTypes._3Way Then
                                                If tempSize.Discharge > _mainTube.BasePipes.Discharge Then
                                                    tempSize.Discharge = _mainTube.BasePipes.Discharge
                                                End If
                                            End If
                                        End If
                                        Exit Sub
                                    End If
                                End If
                            End If
                        Next
                    End If


                Case downstreamType = ObjectTypeKeys.エンドキャップ

                    ' An end cap sizes with capacity 0, so it takes the first row of the key in
                    ' dictionary order whose CoolCapacity is positive and that passes the filters
                    ' below.
                    pipingDiameterTable = FixedDatas.Piping_BranchToBranch_kW
                    capacity = 0

                Case downstreamType <> ObjectTypeKeys.None AndAlso upstreamType <> ObjectTypeKeys.None


                    pipingDiameterTable = FixedDatas.Piping_BranchToBranch_kW
                    ' Connected objects of types not listed above, and tubes with one unknown end,
                    ' fall back to the branch-to-branch table with the BykW indoor total.
                    capacity = _connection.GetBottomConnectedIndoorUnitsCapacity(tb, CapacityKinds.BykW, CoolHeatKeys.冷房, Nothing)
                Case Else
                    pipingDiameterTable = FixedDatas.Piping_BranchToBranch_kW
                    capacity = _connection.GetBottomConnectedIndoorUnitsCapacity(tb, CapacityKinds.BykW, CoolHeatKeys.冷房, Nothing)
            End Select
        End If

        ' Rounding to two decimals keeps the strict comparison with table capacities stable.
        ' 22.405 becomes 22.41, and 22.404 becomes 22.40.
        capacity = Math.Round(capacity, 2, MidpointRounding.AwayFromZero)

        ' A Nothing table means the cases above either returned already or found no rank match, so
        ' only the roof-top step at the end still runs.
        If pipingDiameterTable IsNot Nothing Then

            Dim reverseUPMode As Boolean = False
            Dim reverseUPCpacity As Decimal = 0

            Dim isUtoSize As Boolean = False

            If _systemDivision IsNot Nothing Then

                ' isUtoSize marks U-type systems and enables both the over-400 liquid size-up flag
                ' and the capacity-based liquid size-down further on.
                Select Case _systemDivision.IsUtypeSystem
                    Case True
                        isUtoSize = True

                End Select
            End If


            ' This flag is set only by a branch-to-branch row with CoolCapacity 9999 in a U-type
            ' system. It later raises the liquid size to match the main tube.
            Dim sizeUp_MainpipeOver400 As Boolean = False

            ' Rows are visited in the sorted dictionary's key order, and only rows of the resolved
            ' table key count.
            For Each p1 As FixedPipingBase In pipingDiameterTable.Values
                If p1.PipingTableKey = pipingTabelKey Then

                    Dim ratedCapacity As Double = 0


                    ratedCapacity = CDbl(p1.CoolCapacity)

                    ' The row must have a positive capacity strictly greater than the tube's. With
                    ' rows of 22.4 and 28.0 and a capacity of 22.4, the 28.0 row is chosen, and a
                    ' capacity of 22.39 picks the 22.4 row.
                    If ratedCapacity > 0 AndAlso CDbl(capacity) < ratedCapacity Then

                        ' A ReverseUP row with length and elevation limits stops the scan without
                        ' writing sizes. Its capacity is kept for the reverse-UP step after the
                        ' loop.
                        If p1.ReverseUP AndAlso p1.RefrigerantSaveLength <> 0 AndAlso p1.RefrigerantSaveH1 <> 0 Then

                            reverseUPMode = True

                            reverseUPCpacity = p1.CoolCapacity

                            Exit For

                        Else

                            ' For 2-way tubes a row needs gas and liquid sizes. Rows missing
                            ' either are skipped, and the scan carries on to larger rows.
                            If tb.Type = TubeTypes._2Way Then
                                If p1.GasPipesize > 0 AndAlso p1.Liquidsize > 0 Then

                                    If p1.IsDefault Then


                                        ' Renewal follows the same manual-size and standard-size
                                        ' rules as the rank path, but stays in the loop so the
                                        ' later liquid adjustments can still apply.
                                        If Not _systemDivision Is Nothing AndAlso (_systemDivision.IsRenewal OrElse _renewalMode OrElse (_systemDivision(_jpmini_RenewalType) AndAlso mtList.Contains(tb))) Then

                                            '20141203 ManualSized変更
                                            If tb.Renewal_ManualSized = False AndAlso (tb.BasePipes.Gaz = 0 AndAlso tb.BasePipes.Liquid = 0 OrElse tb.DiameterIsStandard) Then
                                                tempSize.Gaz = p1.GasPipesize
                                                tempSize.Liquid = p1.Liquidsize
                                            End If

                                            tb.StandardGasPipeSize = p1.GasPipesize
                                            tb.StandardLiquidPipeSise = p1.Liquidsize

                                            tb.IsSelectedByKW = True

                                        Else

                                            ' For SHRM-u, a default row with any nonzero
                                            ' RealLimitType is skipped, because only limit type 0
                                            ' may be used here.
                                            If _systemDivision.SystemCategoryKey = SystemTypeKeys.SHRM_u Then
                                                '程度区分０以外はサイズダウンしない
                                                If p1.RealLimitType Then
                                                    Continue For
                                                End If
                                            End If

                                            tempSize.Gaz = p1.GasPipesize
                                            tempSize.Liquid = p1.Liquidsize

                                            ' The 9999 check applies only to the branch-to-branch
                                            ' table and is read only in the non-renewal capping
                                            ' step after the loop.
                                            If isUtoSize Then
                                                If pipingDiameterTable Is FixedDatas.Piping_BranchToBranch_kW Then
                                                    If p1.CoolCapacity = 9999 Then
                                                        sizeUp_MainpipeOver400 = True
                                                    End If

                                                End If

                                            End If
                                            tb.IsSelectedByKW = True
                                        End If
                                    Else

                                        ' Non-default rows never size main or branch-to-branch
                                        ' pipes. They are used only in the outdoor-connect and
                                        ' between-outdoor tables.
                                        If pipingDiameterTable Is FixedDatas.Piping_Mainpipe_kW OrElse pipingDiameterTable Is FixedDatas.Piping_BranchToBranch_kW Then

                                            Continue For

                                        Else

                                            tempSize.Gaz = p1.GasPipesize
                                            tempSize.Liquid = p1.Liquidsize

                                            tb.IsSelectedByKW = True
                                        End If

                                    End If

                                    ' Outdoor-connect tubes also publish the row's balance pipe
                                    ' size to BalancePipeSize.
                                    If upstreamType = ObjectTypeKeys.室外機 AndAlso tb.IsOuConnect Then
                                        BalancePipeSize = p1.Balancesize
                                    End If

                                    ' Refrigerant-saving liquid size-down needs all three save
                                    ' values on the row and applies to the Standard subcategory
                                    ' only when PipeSizeDownSMMSeSTD is set, and always to
                                    ' RefrigerantSave. The main path must have no zero-length tube
                                    ' and be no longer than RefrigerantSaveLength. H1 must be
                                    ' above -1 and within RefrigerantSaveH1.
                                    If IsRefrigerantSavingRegion() AndAlso p1.RefrigerantSaveLength <> 0 AndAlso p1.RefrigerantSaveH1 <> 0 AndAlso p1.RefrigerantSaveLiquidSize <> 0 Then
                                        Dim refSavingFlg As Boolean = False

                                        If _systemDivision IsNot Nothing Then
                                            Select Case _systemDivision.SystemSubCategoryKey
                                                Case SystemSubCategoryKeys.Standard
                                                    If PipeSizeDownSMMSeSTD Then
                                                        refSavingFlg = True
                                                    End If
                                                Case SystemSubCategoryKeys.RefrigerantSave
                                                    refSavingFlg = True
                                            End Select
                                        End If

                                        If refSavingFlg Then

                                            Dim mainTubeList As New List(Of Tube)
                                            Dim refSaveMainLength As Decimal = _connection.GetMainTubeLength(_mainTube, False, Nothing, mainTubeList)
                                            '室外機から途中管までに長さ0がないかチェック
                                            If Not mainTubeList.Where(Function(item) item.Length = 0).Any AndAlso refSaveMainLength <= p1.RefrigerantSaveLength Then

                                                'メインの標高を取得
                                                Dim refSaveMainH1 As Decimal = GetElevDiff_H1()

                                                If refSaveMainH1 > -1 AndAlso refSaveMainH1 <= p1.RefrigerantSaveH1 Then
                                                    tempSize.Liquid = p1.RefrigerantSaveLiquidSize
                                                End If
                                            End If
                                        End If
                                    End If
                                    ' The SMMS-u main-pipe size-up, when active, replaces the
                                    ' liquid size with SizeupLiquid if the row has one. The
                                    ' size-down branch below is then skipped.
                                    If isSMMSu_MainPipeSizeUp(False) Then

                                        If p1.SizeupLiquid <> 0 Then
                                            tempSize.Liquid = p1.SizeupLiquid
                                        End If

                                    Else

                                        Dim refSaveSizeDown_UTypeEx As Boolean = False

                                        If isUtoSize Then

                                            ' A U-type main pipe at 262.5 or more enables the
                                            ' length-based liquid size-down. Otherwise
                                            ' PipeSizedownSMMSu decides, and the main path must be
                                            ' no longer than RefrigerantSaveLength.
                                            If pipingDiameterTable Is FixedDatas.Piping_Mainpipe_kW AndAlso capacity >= 262.5 Then
                                                refSaveSizeDown_UTypeEx = True
                                            End If

                                        End If

                                        If refSaveSizeDown_UTypeEx = False Then

                                            refSaveSizeDown_UTypeEx = PipeSizedownSMMSu
                                        End If


                                        If refSaveSizeDown_UTypeEx AndAlso p1.RefrigerantSaveLength <> 0 AndAlso p1.RefrigerantSaveLiquidSize <> 0 Then
                                            If _connection.GetMainTubeLength(_mainTube, False, Nothing, Nothing) <= p1.RefrigerantSaveLength Then
                                                tempSize.Liquid = p1.RefrigerantSaveLiquidSize
                                            End If
                                        End If

                                    End If

                                    ' For this European case, a main path measured longer than the
                                    ' row's save length moves on to the next row. Sizes already
                                    ' written stay if no later row qualifies.
                                    If IsEur_SD_CNC AndAlso pipingDiameterTable Is FixedDatas.Piping_Mainpipe_kW AndAlso p1.RefrigerantSaveLength <> 0 _
                                        AndAlso _connection.GetMainTubeLength(_mainTube, True, Nothing, Nothing) > p1.RefrigerantSaveLength Then

                                        Continue For

                                    End If


                                    ' Japanese R32 main pipes can drop both the liquid and the gas
                                    ' size, each against its own length limit measured by
                                    ' GetMainLength_R32JP.
                                    If PipeSizeDownR32JP AndAlso pipingDiameterTable Is FixedDatas.Piping_Mainpipe_kW Then

                                        Dim mainTubeLength As Decimal = GetMainLength_R32JP()
                                        '日本向けR32

                                        If p1.RefrigerantSaveLength <> 0 AndAlso p1.RefrigerantSaveLiquidSize <> 0 AndAlso mainTubeLength <= p1.RefrigerantSaveLength Then
                                            tempSize.Liquid = p1.RefrigerantSaveLiquidSize
                                        End If

                                        If p1.SizedownGasLength <> 0 AndAlso p1.SizedownGas <> 0 AndAlso mainTubeLength <= p1.SizedownGasLength Then
                                            tempSize.Gaz = p1.SizedownGas
                                        End If
                                    End If


                                    ' For SM_MiniR32_1fan, a main-pipe row is accepted only when
                                    ' H1 is within its limit, or the limit is 0, and the main path
                                    ' is within its save length. Failing either moves on to the
                                    ' next larger row.
                                    If pipingDiameterTable Is FixedDatas.Piping_Mainpipe_kW AndAlso Not _systemDivision Is Nothing AndAlso _systemDivision.SystemCategoryKey = SystemTypeKeys.SM_MiniR32_1fan Then
                                        If p1.RefrigerantSaveH1 = 0 OrElse GetElevDiff_H1() <= p1.RefrigerantSaveH1 Then
                                            If p1.RefrigerantSaveLength <> 0 AndAlso Not _mainTube Is Nothing Then
                                                If _connection.GetMainTubeLength(_mainTube, False, Nothing, Nothing) > p1.RefrigerantSaveLength Then
                                                    Continue For
                                                End If
                                            End If
                                        Else
                                            Continue For
                                        End If
                                    End If

                                    ' The first row that gets this far ends the scan with its
                                    ' sizes.
                                    Exit For

                                End If

                            ElseIf tb.Type = TubeTypes._3Way AndAlso p1.GasPipesize > 0 AndAlso p1.Liquidsize > 0 AndAlso p1.DischargeSize > 0 Then

                                ' For 3-way tubes a row needs gas, liquid and discharge sizes.
                                ' Rows missing any of them are skipped.
                                If p1.IsDefault Then

                                    If Not _systemDivision Is Nothing AndAlso (_systemDivision.IsRenewal OrElse _renewalMode) Then
                                        ' This renewal test covers only IsRenewal and renewal
                                        ' mode, not the JP-mini type. Unlike 2-way, it overwrites
                                        ' sizes when any one base size is 0, and it ignores
                                        ' Renewal_ManualSized.
                                        If tb.BasePipes.Gaz = 0 OrElse tb.BasePipes.Discharge = 0 OrElse tb.BasePipes.Liquid = 0 OrElse tb.DiameterIsStandard Then
                                            tempSize.Gaz = p1.GasPipesize
                                            tempSize.Discharge = p1.DischargeSize
                                            tempSize.Liquid = p1.Liquidsize
                                        End If

                                        tb.StandardGasPipeSize = p1.GasPipesize
                                        tb.StandardDisPipeSize = p1.DischargeSize
                                        tb.StandardLiquidPipeSise = p1.Liquidsize

                                        tb.IsSelectedByKW = True

                                    Else

                                        Dim cmpFlg As Boolean = False

                                        ' With the size-down flag, only SHRMu_Sizedown rows are
                                        ' accepted. With only the size-up flag, only SHRMu_Sizeup
                                        ' rows are accepted. With neither, only rows whose
                                        ' RealLimitType is 0 are accepted, and every other row is
                                        ' skipped.
                                        If sizeDown_SHRMu Then
                                            If p1.RealLimitType = BtoBLimitTypes.SHRMu_Sizedown Then
                                                cmpFlg = True

                                            End If
                                        ElseIf sizeup_SHRMu Then

                                            If p1.RealLimitType = BtoBLimitTypes.SHRMu_Sizeup Then

                                                cmpFlg = True

                                            End If
                                        Else
                                            '通常の場合

                                            If p1.RealLimitType Then
                                                '程度区分０以外はサイズダウンしない
                                                Continue For
                                            Else
                                                cmpFlg = True
                                            End If
                                        End If

                                        If cmpFlg = False Then
                                            Continue For
                                        End If

                                        tempSize.Gaz = p1.GasPipesize
                                        tempSize.Liquid = p1.Liquidsize
                                        tempSize.Discharge = p1.DischargeSize

                                        tb.IsSelectedByKW = True
                                    End If

                                Else

                                    If pipingDiameterTable Is FixedDatas.Piping_Mainpipe_kW OrElse pipingDiameterTable Is FixedDatas.Piping_BranchToBranch_kW Then

                                        Continue For

                                    Else

                                        tempSize.Gaz = p1.GasPipesize
                                        tempSize.Discharge = p1.DischargeSize
                                        tempSize.Liquid = p1.Liquidsize

                                        tb.IsSelectedByKW = True
                                    End If

                                End If

                                If upstreamType = ObjectTypeKeys.室外機 AndAlso tb.IsOuConnect Then
                                    BalancePipeSize = p1.Balancesize
                                End If

                                ' 3-way refrigerant-saving size-down also needs
                                ' _refrigerantSaveForSHRMe, and then uses the same length,
                                ' zero-length and H1 checks as the 2-way path.
                                If IsRefrigerantSavingRegion() AndAlso _refrigerantSaveForSHRMe AndAlso p1.RefrigerantSaveLength <> 0 AndAlso p1.RefrigerantSaveH1 <> 0 AndAlso p1.RefrigerantSaveLiquidSize <> 0 Then
                                    'メインの長さを取得
                                    Dim mainTubeList As New List(Of Tube)
                                    Dim refSaveMainLength As Decimal = _connection.GetMainTubeLength(_mainTube, False, Nothing, mainTubeList)
                                    If Not mainTubeList.Where(Function(item) item.Length = 0).Any AndAlso refSaveMainLength <= p1.RefrigerantSaveLength Then
                                        'メインの標高を取得
                                        Dim refSaveMainH1 As Decimal = GetElevDiff_H1()
                                        If refSaveMainH1 > -1 AndAlso refSaveMainH1 <= p1.RefrigerantSaveH1 Then
                                            tempSize.Liquid = p1.RefrigerantSaveLiquidSize
                                        End If
                                    End If
                                End If

                                ' For SHRM-u main pipes, every branch below leaves the loop, so
                                ' the SMMS-u and U-type rules after this block never apply to
                                ' them.
                                If isSHRM_u AndAlso pipingDiameterTable Is FixedDatas.Piping_Mainpipe_kW Then

                                    If IsSHRM_u_MainpiprSizeup() Then
                                        ' Takes the first IsSizeup row of this table key in the
                                        ' main-pipe table, whatever its capacity. If there is
                                        ' none, FirstOrDefault yields a pair whose Value is
                                        ' Nothing, and the current row's sizes stay.
                                        Dim dicVal = FixedDatas.Piping_Mainpipe_kW.FirstOrDefault(Function(l) l.Value.PipingTableKey = pipingTabelKey AndAlso l.Value.IsSizeup = True).Value
                                        If dicVal Is Nothing OrElse dicVal.GasPipesize = 0 OrElse dicVal.DischargeSize = 0 OrElse dicVal.Liquidsize = 0 Then
                                            Exit For
                                        End If
                                        tempSize.Gaz = dicVal.GasPipesize
                                        tempSize.Discharge = dicVal.DischargeSize
                                        tempSize.Liquid = dicVal.Liquidsize
                                        Exit For

                                    End If

                                    If PipeSizeDown_SHRM_u AndAlso p1.RefrigerantSaveLength <> 0 AndAlso p1.RefrigerantSaveH1 <> 0 AndAlso p1.RefrigerantSaveLiquidSize <> 0 Then

                                        Dim checkItem As SystemCheckList.CheckItem = Nothing
                                        ' The size-down needs check result 1034 to exist with a
                                        ' value within RefrigerantSaveH1, and this tube's own
                                        ' length, not the main path's, to be within
                                        ' RefrigerantSaveLength.
                                        If ErrorCheckClass.Results.GetItemByItemKey(1034, checkItem) AndAlso checkItem.Value <= p1.RefrigerantSaveH1 AndAlso tb.Length <= p1.RefrigerantSaveLength Then
                                            tempSize.Liquid = p1.RefrigerantSaveLiquidSize
                                            Exit For

                                        Else
                                            Exit For
                                        End If

                                    Else
                                        Exit For
                                    End If
                                End If
                                '20150610 add
                                If isSMMSu_MainPipeSizeUp(False) Then


                                    ' On the SMMS-u size-up path, the liquid size changes only
                                    ' when SizeupLiquid is nonzero, and the scan ends either way.
                                    If p1.SizeupLiquid = 0 Then
                                        Exit For
                                    Else
                                        tempSize.Liquid = p1.SizeupLiquid
                                        Exit For

                                    End If

                                Else
                                    'メインチューブの液管が長、且つ00400以上

                                    Dim refSaveSizeDown_UTypeEx As Boolean = False


                                    If isUtoSize Then
                                        If pipingDiameterTable Is FixedDatas.Piping_Mainpipe_kW AndAlso capacity >= 262.5 Then
                                            refSaveSizeDown_UTypeEx = True

                                        End If

                                    End If

                                    If refSaveSizeDown_UTypeEx = False Then
                                        ' Unlike the 2-way path, the 3-way size-down is also
                                        ' enabled by PipeSizeDownR32JP.
                                        refSaveSizeDown_UTypeEx = PipeSizedownSMMSu OrElse PipeSizeDownR32JP
                                    End If

                                    ' Every branch here leaves the loop, so a 3-way tube always
                                    ' takes the first row that passes the filters above.
                                    If refSaveSizeDown_UTypeEx AndAlso p1.RefrigerantSaveLength <> 0 AndAlso p1.RefrigerantSaveLiquidSize <> 0 Then
                                        If _connection.GetMainTubeLength(_mainTube, False, Nothing, Nothing) <= p1.RefrigerantSaveLength Then
                                            tempSize.Liquid = p1.RefrigerantSaveLiquidSize
                                            Exit For

                                        Else
                                            Exit For
                                        End If
                                    Else
                                        Exit For
                                    End If

                                End If

                            End If
                        End If


                    End If

                End If
            Next

            'reversUPmode

            '20160405 index add
            If reverseUPMode AndAlso reverseUPCpacity <> 0 Then

                ' Candidates are the rows at the recorded capacity whose ReverseUP flag equals
                ' whether any PMV kit exists. Without PMV kits, the non-ReverseUP rows at that
                ' capacity are used.
                Dim hasPmvKit As Boolean = _pmvKits.Any()
                Dim reverseUPPipes As IEnumerable(Of FixedPipingBase) = pipingDiameterTable.Values.Where(Function(pipe) pipe.PipingTableKey = pipingTabelKey AndAlso pipe.CoolCapacity = reverseUPCpacity AndAlso pipe.ReverseUP = hasPmvKit)

                If reverseUPPipes.Any() Then
                    Dim reverseUPTubeList As New List(Of Tube)
                    Dim reverseUPMainLength As Decimal = _connection.GetMainTubeLength(_mainTube, True, Nothing, reverseUPTubeList)

                    ' A zero-length tube on the main path takes the first candidate's gas size
                    ' with its saving liquid size, without checking the length or elevation
                    ' limits.
                    If reverseUPTubeList.Where(Function(item) item.Length = 0).Any Then
                        tempSize.Gaz = reverseUPPipes.First().GasPipesize
                        tempSize.Liquid = reverseUPPipes.First().RefrigerantSaveLiquidSize
                    Else
                        ' Each candidate in turn writes its normal sizes, and the first one whose
                        ' length and H1 limits both hold switches to its saving liquid size and
                        ' stops. If none fits, the last candidate's normal sizes remain, and an H1
                        ' of -1 or below leaves tempSize as it was.
                        Dim reverseUPMainH1 As Decimal = GetElevDiff_H1()
                        If reverseUPMainH1 > -1 Then
                            For Each reverseUPPipe As FixedPipingBase In reverseUPPipes
                                tempSize.Gaz = reverseUPPipe.GasPipesize
                                tempSize.Liquid = reverseUPPipe.Liquidsize
                                If reverseUPMainLength <= reverseUPPipe.RefrigerantSaveLength AndAlso reverseUPMainH1 <= reverseUPPipe.RefrigerantSaveH1 Then
                                    tempSize.Liquid = reverseUPPipe.RefrigerantSaveLiquidSize
                                    Exit For
                                End If
                            Next
                        End If
                    End If
                End If

            End If

            ' In renewal modes, a branch-to-branch result is capped at the main tube's base sizes
            ' only when chkTmpisDefault accepts it.
            If _systemDivision IsNot Nothing AndAlso (_systemDivision.IsRenewal OrElse _renewalMode OrElse _systemDivision(_jpmini_RenewalType)) Then

                If pipingDiameterTable Is FixedDatas.Piping_BranchToBranch_kW Then
                    If chkTmpisDefault(tempSize, tb) Then


                        If _mainTube IsNot Nothing Then

                            tb.SameMainPipeG_AutoPiping = False
                            tb.SameMainPipeL_AutoPiping = False
                            tb.SameMainPipeD_AutoPiping = False
                            ' The SameMainPipe flags are cleared first and set only for the sizes
                            ' actually cut, so they remain False for manually sized tubes.
                            If tb.Renewal_ManualSized = False Then
                                If tempSize.Gaz > _mainTube.BasePipes.Gaz Then
                                    tempSize.Gaz = _mainTube.BasePipes.Gaz

                                    tb.SameMainPipeG_AutoPiping = True
                                End If
                                If tempSize.Liquid > _mainTube.BasePipes.Liquid Then
                                    tempSize.Liquid = _mainTube.BasePipes.Liquid

                                    tb.SameMainPipeL_AutoPiping = True
                                End If
                                If tb.Type = TubeTypes._3Way Then
                                    If tempSize.Discharge > _mainTube.BasePipes.Discharge Then
                                        tempSize.Discharge = _mainTube.BasePipes.Discharge

                                        tb.SameMainPipeD_AutoPiping = True
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            Else
                ' Outside renewal, branch-to-branch sizes are always capped at the main tube's
                ' base sizes.
                If pipingDiameterTable Is FixedDatas.Piping_BranchToBranch_kW Then
                    If Not _mainTube Is Nothing Then

                        If tempSize.Gaz > _mainTube.BasePipes.Gaz Then
                            tempSize.Gaz = _mainTube.BasePipes.Gaz
                        End If
                        If tempSize.Liquid > _mainTube.BasePipes.Liquid Then
                            tempSize.Liquid = _mainTube.BasePipes.Liquid
                        End If
                        If tb.Type = TubeTypes._3Way Then
                            If tempSize.Discharge > _mainTube.BasePipes.Discharge Then
                                tempSize.Discharge = _mainTube.BasePipes.Discharge
                            End If
                        End If

                        ' The raise comes after the cap, so when the flag is set the liquid ends
                        ' equal to the main tube's base liquid. A capped 9.52 under a main liquid
                        ' of 12.7 becomes 12.7.
                        If sizeUp_MainpipeOver400 Then
                            If _mainTube.BasePipes.Liquid > tempSize.Liquid Then
                                tempSize.Liquid = _mainTube.BasePipes.Liquid
                            End If
                        End If
                    End If
                End If
            End If

        End If


        '20150302
        Dim dblTemp As Decimal = 0
        ' This runs on every path that reaches the end. When the roof-top check reports True, the
        ' main tube's base gas size, not tb's, is replaced by the diameter it returned.
        If Convert.ToBoolean(GetGasPipingDiameter_RoofTop(dblTemp)) Then
            _mainTube.BasePipes.Gaz = dblTemp
        End If

    End Sub

End Class
