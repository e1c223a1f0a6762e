' Picks gas, liquid and discharge pipe sizes for one vertical tube from the fixed piping tables
' and writes them into the tube in place. SetVerticalTubeSizeHP finds the riser that holds the
' tube and classifies the objects above and below it. From that pair it chooses a table and a
' capacity in HP: the outdoor unit's capacity code, the indoor unit's capacity code, or the
' cooling HP of the indoor units downstream. It then walks the rows that share the active piping
' table key and applies the first suitable row with a larger capacity, followed by
' refrigerant-saving, size-down and size-up adjustments. Branch-to-branch results are finally
' capped at the main tube's sizes. The method reads shared class state such as _systemDivision,
' _renewalMode, _mainTube and _connection, and it writes to tb and BalancePipeSize.
Option Strict On
Option Explicit On
Imports ST.Common
Imports VALVIRIO.SystemDrawing.Model.GlobalModule
Imports ST.Common.GeneralTools
Imports C1.Win.C1FlexGrid
Imports ST.Common.CommonTools
Partial Public Class TubingSystem
    Inherits DocumentDataCountKeyObjectItemBase(Of TubingSystems, TubingSystem)
    ''' <summary>
    ''' Returns nothing and changes tb directly. Several paths leave early through Exit Sub, for
    ''' example the DX valve and indoor connection paths. On those paths the later table loop and
    ''' the main-tube cap never run, so steps added near the end will not see them.
    ''' </summary>
    Public Overloads Sub SetVerticalTubeSizeHP(ByVal tb As Tube)
        ' Piping table key that filters every table lookup below; rows carrying any other key are
        ' skipped.
        Dim pTableKey As Integer

        ' Kinds of the objects found above and below the riser. Together they choose the Select
        ' Case branch that sets the table and the capacity.
        Dim upType As ObjectTypeKeys = ObjectTypeKeys.None
        Dim downType As ObjectTypeKeys = ObjectTypeKeys.None

        ' dcRiser is the riser found for tb, and setRiser is its first input riser. TopObject is
        ' searched upward from setRiser and BottomObject downward from dcRiser.
        Dim setRiser As Riser = Nothing
        Dim dcRiser As Riser = Nothing
        Dim TopObject As Object = Nothing
        Dim BottomObject As Object = Nothing
        ' pTable stays Nothing on the indoor unit path unless a DX kit sets it. When it is Nothing
        ' the whole table loop and the main-tube cap are skipped.
        Dim pTable As SortedDictionary(Of Integer, FixedPipingBase) = Nothing


        '能力とサイズ決定用の能力
        Dim CapacityHP As Decimal = 0

        'Riser探し
        dcRiser = Me.Risers.SearchRiserFromTube(tb.Key)
        ' If the found riser has no input item, there is no upper riser to search from, and tb is
        ' left unchanged.
        If dcRiser.InItems.Count <> 0 Then
            ' Only the first input item is used; any further inputs are ignored.
            setRiser = CType(dcRiser.InItems(0), Riser)
            TopObject = Connection.GetUpperObjectUnitOrAccessory(setRiser, Nothing)
            BottomObject = Connection.GetDownerObjectUnitOrAccessory(dcRiser, Nothing)

            upType = GetObjectType(TopObject)
            downType = GetObjectType(BottomObject)

            ' 立ち管 is folded into 分岐菅 at both ends, so the branch pair cases below also cover it.
            If upType = ObjectTypeKeys.立ち管 Then
                upType = ObjectTypeKeys.分岐菅
            End If
            If downType = ObjectTypeKeys.立ち管 Then
                downType = ObjectTypeKeys.分岐菅
            End If

            '2018/09/18 高低差は入口をみるとき部分過不足分岐ならそれをみる
            Dim comTb As Object = tb
            ' Downstream capacity is measured from tb. When tb has no input item of its own, it is
            ' measured from the riser instead, so the indoor units below are still reached.
            If tb.InItems.Count = 0 Then
                comTb = dcRiser
            End If

            ' mainTubeList is filled with the tubes that GetMainTubeLength walks from MainTube.
            ' The returned length is discarded here; only whether tb is in the list is used later,
            ' in the renewal tests.
            Dim mainTubeList As New List(Of Tube)
            Connection.GetMainTubeLength(MainTube, False, Nothing, mainTubeList)

            ' Key precedence: the system division key first, replaced by a nonzero outdoor master
            ' key, then by a nonzero renewal key in renewal mode. For example, division 1, master
            ' 3 and renewal mode with renewal key 5 gives 5.
            pTableKey = Me._systemDivision.PipingTableKey
            Dim ouMaster As FixedOutdoorUnit = GetSystemOuMaster()
            If ouMaster IsNot Nothing AndAlso ouMaster.PipingTableKey <> 0 Then
                pTableKey = ouMaster.PipingTableKey
            End If
            If _renewalMode AndAlso _systemDivision.PipingTableKey_Renewal <> 0 Then
                pTableKey = _systemDivision.PipingTableKey_Renewal
            End If

            Dim renewalType As GlobalModule.JPMini_RenewalType = _jpmini_RenewalType
            ' For the OtherRef renewal type, tubes on the main run use the renewal key, whatever
            ' the earlier steps chose.
            If renewalType = GlobalModule.JPMini_RenewalType.OtherRef AndAlso mainTubeList.Contains(tb) Then
                pTableKey = _systemDivision.PipingTableKey_Renewal
            End If

            '2022/11/09 R32シリーズ列追加対応
            Dim isUtypeSystem As Boolean = _systemDivision IsNot Nothing AndAlso _systemDivision.IsUtypeSystem
            ' Set when a U-type system takes a branch-to-branch row whose CapacityHP is 9999. At
            ' the end it raises tb's liquid size to the main tube's liquid size.
            Dim RenewalMain As Boolean = False

            ' Select Case True runs only the first case whose condition holds, so order matters.
            ' An outdoor unit above wins over any bottom type, an indoor unit below wins over
            ' every branch pair, and an end cap below wins over the generic known-pair case.
            Select Case True
                Case upType = ObjectTypeKeys.室外機
                    ' An outdoor unit above means tb sits on the main pipe run, so the main pipe
                    ' table is searched.
                    pTable = FixedDatas.Piping_Mainpipe

                    '2009/09/08 室外機は容量HPが変更されるため、設定していない場合にImの容量HPを参照するように改良
                    If Me._setOutdoorUnit IsNot Nothing Then
                        ' _setOutdoorUnit takes precedence over the drawn unit's master. If
                        ' neither applies, CapacityHP stays 0, and the first row with any positive
                        ' capacity will match.
                        CapacityHP = Me._setOutdoorUnit.CapacityCode
                    Else
                        If TypeOf (TopObject) Is OutdoorUnit Then
                            CapacityHP = CType(TopObject, OutdoorUnit).Master.CapacityCode
                        End If
                    End If
                Case downType = ObjectTypeKeys.室内機
                    ' The code casts BottomObject to IndoorUnit here, so a 室内機 bottom must be an
                    ' IndoorUnit instance.
                    Dim iu As IndoorUnit = CType(BottomObject, IndoorUnit)
                    Dim DxCheck As Boolean = False
                    ' Without a master, CapacityHP stays 0, no DX handling runs, and the indoor
                    ' connection loop compares rows against 0.
                    If iu.Master(False) IsNot Nothing Then
                        CapacityHP = iu.Master(False).CapacityCode

                        If iu.IsDxKit = True Then
                            Select Case GetBuildRegionKey()
                                Case GlobalModule.FirstRegionKeys.NorthAmerica
                                    ' In North America, a DX kit below capacity code 168 with at
                                    ' most one valve keeps the indoor connection table. Otherwise
                                    ' the main pipe table is used, and DxCheck skips the indoor
                                    ' connection loop.
                                    If iu.Master(False).CapacityCode < New Decimal(168) AndAlso iu.GetDxValveCount <= 1 Then
                                    Else
                                        pTable = FixedDatas.Piping_Mainpipe
                                        DxCheck = True
                                    End If
                                Case FirstRegionKeys.Europe, FirstRegionKeys.MiddleEast, FirstRegionKeys.[Global], FirstRegionKeys.Africa, FirstRegionKeys.India
                                    If Not iu.Master(False) Is Nothing Then
                                        Dim sTypeKey As Integer = iu.Master(False).SpecialActionKey
                                        ' When SpecialActionKey is 16, the DX valve connect rows
                                        ' for this key are scanned in order. The first row with
                                        ' capacity above CapacityHP and both sizes nonzero makes
                                        ' tb two-way and caps each size at the main tube's, for
                                        ' example row gas 15.88 against main gas 12.7 gives 12.7.
                                        ' If _mainTube is missing, that row writes nothing and the
                                        ' scan moves on.
                                        If sTypeKey = 16 Then
                                            Dim qrs = From pp In FixedDatas.Piping_DxValveConnect.Values
                                                      Where pp.PipingTableKey = pTableKey
                                            If qrs.Count > 0 Then
                                                For Each fp As FixedPipingBase In qrs
                                                    If CapacityHP < fp.CapacityHP AndAlso Not fp.GasPipesize = 0 AndAlso Not fp.Liquidsize = 0 Then
                                                        tb.Type = TubeTypes._2Way
                                                        If Not Me._mainTube Is Nothing Then
                                                            tb.BasePipes.Gaz = Math.Min(fp.GasPipesize, Me._mainTube.BasePipes.Gaz)
                                                            tb.BasePipes.Liquid = Math.Min(fp.Liquidsize, Me._mainTube.BasePipes.Liquid)
                                                            Exit Sub
                                                        End If
                                                    End If
                                                Next
                                            End If
                                        End If
                                    End If
                                    ' More than one DX valve switches to the branch-to-branch
                                    ' table and skips the indoor connection loop. This runs even
                                    ' after the SpecialActionKey scan found no row.
                                    If iu.GetDxValveCount > 1 Then
                                        pTable = FixedDatas.Piping_BranchToBranch
                                        DxCheck = True
                                    End If
                            End Select
                        End If

                    End If

                    If DxCheck = False Then
                        ' Rows are taken in table order. The first row that passes all the checks
                        ' below ends the method through Exit Sub, so the shared table loop further
                        ' down never runs for this tube.
                        For Each fp As FixedPiping_IndoorunitConnect In FixedDatas.Piping_IndoorunitConnect.Values
                            If fp.PipingTableKey <> pTableKey Then
                                Continue For
                            End If

                            Dim GoodFlag As Boolean = False

                            '2018/06/11 8kW～14kWでFS機種選定
                            Dim IsJP_FlowSelector As Boolean = False
                            ' A flow selector above whose master is single and whose SeriesKey is
                            ' 3 or 5 selects only rows marked FromFS. Every other case selects
                            ' only rows not marked FromFS. TopObject is cast to FlowSelector, so a
                            ' 電磁弁 top must be one.
                            If upType = ObjectTypeKeys.電磁弁 Then
                                Dim fpsw As FlowSelector = CType(TopObject, FlowSelector)
                                If Not fpsw.Master Is Nothing AndAlso Not fpsw.Master.IsMulti Then
                                    '2023/04/03 R410A 14kw~28kw_end branch_FS配管
                                    If fpsw.Master.SeriesKey = 3 OrElse fpsw.Master.SeriesKey = 5 Then
                                        IsJP_FlowSelector = True
                                    End If
                                End If
                            End If

                            ' Length of the connected tubing between the indoor unit and the
                            ' object above. It is compared with each row's CheckLength.
                            Dim upperT As Decimal = Connection.GetTopConnectedTubeLength(BottomObject, TopObject, False, Nothing)

                            ' Only default rows whose FromFS flag matches IsJP_FlowSelector can
                            ' qualify; non-default rows never set GoodFlag.
                            If (IsJP_FlowSelector AndAlso fp.FromFS) OrElse (Not IsJP_FlowSelector AndAlso Not fp.FromFS) Then
                                If fp.IsDefault Then
                                    '2013/06/26 指定長さが設定されている場合
                                    If fp.CheckLength <> New Decimal(0) Then
                                        If fp.CheckLength < upperT Then
                                            '指定長さ以上
                                            If fp.CheckOver AndAlso CapacityHP < fp.CapacityHP Then
                                                GoodFlag = True
                                            End If
                                        Else
                                            '指定長さ未満
                                            If Not fp.CheckOver AndAlso CapacityHP < fp.CapacityHP Then
                                                GoodFlag = True
                                            End If
                                        End If
                                    Else
                                        If CapacityHP < fp.CapacityHP Then
                                            GoodFlag = True
                                        End If
                                    End If
                                End If
                            End If

                            ' GoodFlag alone does not end the loop. A row missing a gas or liquid
                            ' size writes nothing, and the next row is tried.
                            If GoodFlag Then
                                '2011/07/15
                                If tb.Type = TubeTypes._3Way AndAlso CType(BottomObject, IndoorUnit).IsCoolingOnly Then
                                    tb.Type = TubeTypes._2Way
                                End If

                                If fp.GasPipesize > 0 AndAlso fp.Liquidsize > 0 Then
                                    If _systemDivision IsNot Nothing Then
                                        ' In renewal, a tube whose sizes were changed by hand
                                        ' (nonzero and not standard) keeps its sizes. The row's
                                        ' sizes are still recorded as the standard sizes, so the
                                        ' renewal cap at the end can compare against them.
                                        If _systemDivision.IsRenewal OrElse _renewalMode OrElse _systemDivision.isRenewalMainPipeOnly(_jpmini_RenewalType) AndAlso mainTubeList.Contains(tb) Then
                                            If fp.IsDefault Then
                                                If (tb.BasePipes.Gaz = 0 AndAlso tb.BasePipes.Liquid = 0) OrElse tb.DiameterIsStandard Then  '2015/06/15 配管径を変更している場合は上書きしない。
                                                    tb.BasePipes.Gaz = fp.GasPipesize
                                                    tb.BasePipes.Liquid = fp.Liquidsize
                                                End If
                                                tb.StandardGasPipeSize = fp.GasPipesize
                                                tb.StandardLiquidPipeSise = fp.Liquidsize

                                                tb.IsSelectedByKW = False
                                                ' Ends the method so that the non-renewal assignment
                                                ' below does not overwrite the renewal result.
                                                Exit Sub '計算書の結果がデフォルト長さを超えた場合は上書きしない。
                                            Else
                                                'デフォルトでない場合は上書きしない。
                                            End If
                                        End If
                                    End If

                                    ' Outside renewal, the row's sizes always replace tb's current
                                    ' sizes.
                                    If fp.IsDefault Then
                                        tb.BasePipes.Gaz = fp.GasPipesize
                                        tb.BasePipes.Liquid = fp.Liquidsize
                                        tb.IsSelectedByKW = False
                                    Else
                                        'デフォルトでない場合は上書きしない。
                                    End If

                                    Exit Sub
                                End If
                            End If

                        Next

                    End If

                ' All of the branch, header, flow selector and shutoff valve pairs below use the
                ' same table and the same downstream cooling HP. They are listed separately, but
                ' they behave identically to the final generic cases.
                Case upType = ObjectTypeKeys.分岐菅 AndAlso downType = ObjectTypeKeys.分岐菅
                    pTable = FixedDatas.Piping_BranchToBranch
                    CapacityHP = CDec(Me._connection.GetBottomConnectedIndoorUnitsCapacity(comTb, CapacityKinds.ByHorsePower, GlobalModule.CoolHeatKeys.冷房, Nothing))

                Case upType = ObjectTypeKeys.分岐菅 AndAlso downType = ObjectTypeKeys.ヘッダー
                    pTable = FixedDatas.Piping_BranchToBranch
                    CapacityHP = CDec(Me._connection.GetBottomConnectedIndoorUnitsCapacity(comTb, CapacityKinds.ByHorsePower, GlobalModule.CoolHeatKeys.冷房, Nothing))

                Case upType = ObjectTypeKeys.ヘッダー AndAlso downType = ObjectTypeKeys.ヘッダー
                    pTable = FixedDatas.Piping_BranchToBranch
                    CapacityHP = CDec(Me._connection.GetBottomConnectedIndoorUnitsCapacity(comTb, CapacityKinds.ByHorsePower, GlobalModule.CoolHeatKeys.冷房, Nothing))

                Case upType = ObjectTypeKeys.ヘッダー AndAlso downType = ObjectTypeKeys.分岐菅
                    pTable = FixedDatas.Piping_BranchToBranch
                    CapacityHP = CDec(Me._connection.GetBottomConnectedIndoorUnitsCapacity(comTb, CapacityKinds.ByHorsePower, GlobalModule.CoolHeatKeys.冷房, Nothing))

                Case upType = ObjectTypeKeys.分岐菅 AndAlso downType = ObjectTypeKeys.電磁弁
                    pTable = FixedDatas.Piping_BranchToBranch
                    CapacityHP = CDec(Me._connection.GetBottomConnectedIndoorUnitsCapacity(comTb, CapacityKinds.ByHorsePower, GlobalModule.CoolHeatKeys.冷房, Nothing))

                Case upType = ObjectTypeKeys.ヘッダー AndAlso downType = ObjectTypeKeys.電磁弁
                    pTable = FixedDatas.Piping_BranchToBranch
                    CapacityHP = CDec(Me._connection.GetBottomConnectedIndoorUnitsCapacity(comTb, CapacityKinds.ByHorsePower, GlobalModule.CoolHeatKeys.冷房, Nothing))

                Case upType = ObjectTypeKeys.電磁弁 AndAlso downType = ObjectTypeKeys.分岐菅
                    pTable = FixedDatas.Piping_BranchToBranch
                    CapacityHP = CDec(Me._connection.GetBottomConnectedIndoorUnitsCapacity(comTb, CapacityKinds.ByHorsePower, GlobalModule.CoolHeatKeys.冷房, Nothing))

                Case upType = ObjectTypeKeys.電磁弁 AndAlso downType = ObjectTypeKeys.ヘッダー
                    pTable = FixedDatas.Piping_BranchToBranch
                    CapacityHP = CDec(Me._connection.GetBottomConnectedIndoorUnitsCapacity(comTb, CapacityKinds.ByHorsePower, GlobalModule.CoolHeatKeys.冷房, Nothing))

                Case upType = ObjectTypeKeys.分岐菅 AndAlso downType = ObjectTypeKeys.シャットオフバルブ
                    pTable = FixedDatas.Piping_BranchToBranch
                    CapacityHP = CDec(Me._connection.GetBottomConnectedIndoorUnitsCapacity(comTb, CapacityKinds.ByHorsePower, GlobalModule.CoolHeatKeys.冷房, Nothing))

                Case upType = ObjectTypeKeys.ヘッダー AndAlso downType = ObjectTypeKeys.シャットオフバルブ
                    pTable = FixedDatas.Piping_BranchToBranch
                    CapacityHP = CDec(Me._connection.GetBottomConnectedIndoorUnitsCapacity(comTb, CapacityKinds.ByHorsePower, GlobalModule.CoolHeatKeys.冷房, Nothing))

                Case upType = ObjectTypeKeys.シャットオフバルブ AndAlso downType = ObjectTypeKeys.分岐菅
                    pTable = FixedDatas.Piping_BranchToBranch
                    CapacityHP = CDec(Me._connection.GetBottomConnectedIndoorUnitsCapacity(comTb, CapacityKinds.ByHorsePower, GlobalModule.CoolHeatKeys.冷房, Nothing))

                Case upType = ObjectTypeKeys.シャットオフバルブ AndAlso downType = ObjectTypeKeys.ヘッダー
                    pTable = FixedDatas.Piping_BranchToBranch
                    CapacityHP = CDec(Me._connection.GetBottomConnectedIndoorUnitsCapacity(comTb, CapacityKinds.ByHorsePower, GlobalModule.CoolHeatKeys.冷房, Nothing))

                ' An end cap below has no downstream load, so CapacityHP 0 matches the first
                ' branch row with a positive capacity.
                Case downType = ObjectTypeKeys.エンドキャップ
                    pTable = FixedDatas.Piping_BranchToBranch
                    CapacityHP = New Decimal(0)  '2008/02/12

                ' Any remaining pair where both kinds are known; this produces the same result as
                ' Case Else.
                Case downType <> 0 AndAlso upType <> 0
                    '2013/07/15
                    pTable = FixedDatas.Piping_BranchToBranch
                    CapacityHP = CDec(Me._connection.GetBottomConnectedIndoorUnitsCapacity(comTb, CapacityKinds.ByHorsePower, GlobalModule.CoolHeatKeys.冷房, Nothing))

                Case Else
                    pTable = FixedDatas.Piping_BranchToBranch
                    CapacityHP = CDec(Me._connection.GetBottomConnectedIndoorUnitsCapacity(comTb, CapacityKinds.ByHorsePower, GlobalModule.CoolHeatKeys.冷房, Nothing))

            End Select

            ' Rounds to two decimals with midpoints away from zero, so 2.345 becomes 2.35 rather
            ' than the banker's 2.34. The comparisons below therefore see the same value that a
            ' displayed capacity would show.
            CapacityHP = Math.Round(CapacityHP, 2, MidpointRounding.AwayFromZero)

            'マスターから容量を探す
            If pTable IsNot Nothing Then

                ' HPOver is set when a reverse-up row with saving data is reached. overCapacityHP
                ' keeps that row's capacity for the lookup after the loop.
                Dim HPOver As Boolean = False
                Dim overCapacityHP As Decimal = 0

                ' Rows are visited in the dictionary's key order. The first row whose capacity is
                ' strictly above CapacityHP is the starting candidate. For example, CapacityHP 8
                ' skips a row of 8 and takes a row of 10, and rows with capacity 0 never match.
                For Each fpp As FixedPipingBase In pTable.Values

                    If fpp.PipingTableKey <> pTableKey Then
                        Continue For
                    End If

                    Dim dblSize As Double = 0

                    dblSize = CDbl(fpp.CapacityHP)

                    If dblSize > 0 AndAlso CDbl(CapacityHP) < dblSize Then

                        '2018/01/17 本体裏面配管の場合は、サイズが同じ場合にもキットサイズがある場合にはキットサイズに変更
                        Dim fp As FixedPipingBase = fpp
                        ' A reverse-up row that has both a save length and an H1 limit stops the
                        ' search. Sizing is then taken from the HPOver block after the loop, and
                        ' tb is not written here.
                        If fp.ReverseUP AndAlso Not fp.RefrigerantSaveLength = 0 AndAlso Not fp.RefrigerantSaveH1 = 0 Then
                            HPOver = True
                            overCapacityHP = fp.CapacityHP
                            Exit For
                        End If


                        ' Two-way tubes need both gas and liquid sizes. A row missing either size
                        ' writes nothing, and the next larger row is tried.
                        If tb.Type = TubeTypes._2Way Then

                            If fp.GasPipesize > 0 AndAlso fp.Liquidsize > 0 Then

                                If fp.IsDefault Then

                                    ' Renewal keeps hand-changed or manually sized diameters but
                                    ' always records the standard sizes. Outside renewal, the
                                    ' row's sizes are written directly.
                                    If _systemDivision IsNot Nothing AndAlso (_systemDivision.IsRenewal OrElse _renewalMode OrElse _systemDivision.isRenewalMainPipeOnly(_jpmini_RenewalType) AndAlso mainTubeList.Contains(tb)) Then       '2016/08/26 Renewalの時主管と同じ場合に管サイズそのままに
                                        If Not tb.Renewal_ManualSized Then
                                            If (tb.BasePipes.Gaz = 0 AndAlso tb.BasePipes.Liquid = 0) OrElse tb.DiameterIsStandard Then  '2015/06/15 配管径を変更している場合は上書きしない。
                                                tb.BasePipes.Gaz = fp.GasPipesize
                                                tb.BasePipes.Liquid = fp.Liquidsize
                                            End If
                                        End If

                                        tb.StandardGasPipeSize = fp.GasPipesize
                                        tb.StandardLiquidPipeSise = fp.Liquidsize
                                        tb.IsSelectedByKW = False
                                    Else
                                        '2018/07/05 以下の条件で次の機種検索させる
                                        If _systemDivision.SystemCategoryKey = SystemTypeKeys.SHRM_u AndAlso fp.RealLimitType <> 0 Then
                                            Continue For
                                        End If

                                        tb.BasePipes.Gaz = fp.GasPipesize
                                        tb.BasePipes.Liquid = fp.Liquidsize

                                        '2022/11/09 R32シリーズ列追加対応
                                        If isUtypeSystem AndAlso pTable Is FixedDatas.Piping_BranchToBranch AndAlso fp.CapacityHP = 9999 Then
                                            RenewalMain = True
                                        End If

                                        tb.IsSelectedByKW = False
                                    End If
                                Else
                                    ' Non-default rows are skipped for the main pipe and branch
                                    ' tables. For the indoor connection and DX tables, they are
                                    ' applied as they are.
                                    If pTable Is FixedDatas.Piping_Mainpipe OrElse pTable Is FixedDatas.Piping_BranchToBranch Then
                                        Continue For
                                    End If

                                    tb.BasePipes.Gaz = fp.GasPipesize
                                    tb.BasePipes.Liquid = fp.Liquidsize
                                    tb.IsSelectedByKW = False
                                End If

                                ' The balance pipe size is taken only when tb hangs directly from
                                ' the outdoor unit.
                                If upType = ObjectTypeKeys.室外機 Then
                                    BalancePipeSize = fp.Balancesize
                                End If

                                '2018/03/02 冷媒回収対象地域なら設定
                                If IsRefrigerantSavingRegion() AndAlso fp.RefrigerantSaveLength <> 0 AndAlso fp.RefrigerantSaveH1 <> 0 AndAlso
                                    fp.RefrigerantSaveLiquidSize <> 0 AndAlso _systemDivision IsNot Nothing Then

                                    ' Standard subcategory systems size down only when
                                    ' PipeSizeDownSMMSeSTD is set. RefrigerantSave subcategory
                                    ' systems always size down, and other subcategories never do.
                                    Dim sizeDown As Boolean = False
                                    Select Case _systemDivision.SystemSubCategoryKey
                                        Case GlobalModule.SystemSubCategoryKeys.Standard
                                            If PipeSizeDownSMMSeSTD Then
                                                sizeDown = True
                                            End If
                                        Case GlobalModule.SystemSubCategoryKeys.RefrigerantSave
                                            sizeDown = True
                                    End Select

                                    If sizeDown Then
                                        '2018/11/14
                                        Dim forH As New List(Of Tube)

                                        ' forH collects the main run tubes; if any of them has
                                        ' length 0, the size-down is refused. For example, with a
                                        ' save length of 30, a main length of 25, an H1 limit of
                                        ' 10 and an H1 of 8, the liquid size becomes
                                        ' RefrigerantSaveLiquidSize. An H1 of -1 or less blocks
                                        ' the size-down.
                                        Dim tLen2 As Decimal = _connection.GetMainTubeLength(_mainTube, False, Nothing, forH)

                                        If Not forH.Where(Function(item) item.Length = 0).Any AndAlso tLen2 <= fp.RefrigerantSaveLength Then
                                            Dim h1Diff As Decimal = GetElevDiff_H1()
                                            If h1Diff > -1 AndAlso h1Diff <= fp.RefrigerantSaveH1 Then
                                                tb.BasePipes.Liquid = fp.RefrigerantSaveLiquidSize
                                            End If
                                        End If
                                    End If

                                End If

                                '2018/05/31 日本モードR410Aの縮管対応
                                If PipeSizedownSMMSu OrElse PipeSizeDownR32JP Then
                                    ' The liquid size-down here depends only on main tube length,
                                    ' with no H1 check. It can overwrite the liquid size set by
                                    ' the block above.
                                    If fp.RefrigerantSaveLength <> 0 AndAlso fp.RefrigerantSaveLiquidSize <> 0 Then
                                        If _connection.GetMainTubeLength(Me._mainTube, False) <= fp.RefrigerantSaveLength Then
                                            tb.BasePipes.Liquid = fp.RefrigerantSaveLiquidSize
                                        End If
                                    End If
                                End If

                                '2018/06/05 MiniR32 規格の最上流のA管が&Rサイズの時、下流に&RH1制約があっても設定
                                If IsEur_SD_CNC AndAlso pTable Is FixedDatas.Piping_Mainpipe AndAlso fp.RefrigerantSaveLength <> 0 Then
                                    ' When the main length measured with the second argument True
                                    ' exceeds the save length, the next row is tried. Sizes
                                    ' already written for this row stay unless a later row writes
                                    ' over them.
                                    If _connection.GetMainTubeLength(_mainTube, True) > fp.RefrigerantSaveLength Then Continue For
                                End If


                                Dim fixedFlag As Boolean = False
                                '2019/03/19 R32VRFの場合は2段過不足キット選択時液管のみひとつ上のサイズを配管に設定する仕様（ST-70）
                                If R32VRF_JP_LiquidSizeUp() AndAlso fpp.SizeupLiquid <> 0 Then
                                    tb.BasePipes.Liquid = fp.SizeupLiquid
                                    fixedFlag = True
                                End If


                                'ちがう地域のときは液管サイズのみダウンサイズさせる
                                If PipeSizeDownR32JP AndAlso pTable Is FixedDatas.Piping_Mainpipe Then

                                    ' GetMainLength_R32JP gives one length, and that length gates
                                    ' both the liquid size-down and the gas size-down. Each has
                                    ' its own limit, so either can apply without the other.
                                    Dim tlenr32 As Decimal = GetMainLength_R32JP()

                                    If fixedFlag = False AndAlso fp.RefrigerantSaveLength <> 0 AndAlso fp.RefrigerantSaveLiquidSize <> 0 AndAlso
                                        tlenr32 <= fp.RefrigerantSaveLength Then
                                        tb.BasePipes.Liquid = fp.RefrigerantSaveLiquidSize
                                    End If

                                    'ガス管もダウンサイズ
                                    If fp.SizedownGasLength <> 0 AndAlso fp.SizedownGas <> 0 AndAlso tlenr32 <= fp.SizedownGasLength Then
                                        tb.BasePipes.Gaz = fp.SizedownGas
                                    End If

                                End If

                                'Miniだけど1馬力で本体下流側の次の管がHレス本体でなく3m10m以内のA管の時
                                If Not pTable Is FixedDatas.Piping_Mainpipe OrElse _systemDivision Is Nothing OrElse
                                     _systemDivision.SystemCategoryKey <> SystemTypeKeys.SM_MiniR32_1fan Then Exit For
                                ' Only SM_MiniR32_1fan on the main pipe table gets here;
                                ' everything else has already left the loop. The loop ends when H1
                                ' and main length are within the row's limits, or when either
                                ' limit is unset. Otherwise the next larger row is tried. For
                                ' example, an H1 limit of 10 with a measured H1 of 12 moves on to
                                ' the next row.
                                If fp.RefrigerantSaveH1 = 0 OrElse GetElevDiff_H1() <= fp.RefrigerantSaveH1 Then
                                    If fp.RefrigerantSaveLength = 0 OrElse _mainTube Is Nothing Then
                                        Exit For
                                    End If
                                    If _connection.GetMainTubeLength(_mainTube, False) <= fp.RefrigerantSaveLength Then
                                        Exit For
                                    End If
                                End If

                            End If

                        ElseIf tb.Type = TubeTypes._3Way AndAlso fp.GasPipesize > 0 AndAlso fp.Liquidsize > 0 AndAlso fp.DischargeSize > 0 Then

                            ' Three-way rows need gas, liquid and discharge sizes all nonzero.
                            ' Otherwise this row is skipped, and the next larger row is tried.
                            If fp.IsDefault Then
                                ' In renewal, a tube with a size changed by hand keeps its sizes,
                                ' while the standard gas, discharge and liquid sizes are still
                                ' recorded.
                                If _systemDivision IsNot Nothing AndAlso (_systemDivision.IsRenewal OrElse _renewalMode OrElse _systemDivision.isRenewalMainPipeOnly(_jpmini_RenewalType) AndAlso mainTubeList.Contains(tb)) Then       '2016/08/26 Renewalの時主管と同じ場合に管サイズそのままに
                                    If tb.BasePipes.Gaz = 0 AndAlso tb.BasePipes.Discharge = 0 AndAlso tb.BasePipes.Liquid = 0 OrElse tb.DiameterIsStandard Then  '2015/06/15 配管径を変更している場合は上書きしない。
                                        tb.BasePipes.Gaz = fp.GasPipesize
                                        tb.BasePipes.Discharge = fp.DischargeSize
                                        tb.BasePipes.Liquid = fp.Liquidsize
                                    End If
                                    tb.StandardGasPipeSize = fp.GasPipesize
                                    tb.StandardDisPipeSize = fp.DischargeSize
                                    tb.StandardLiquidPipeSise = fp.Liquidsize
                                    tb.IsSelectedByKW = False
                                Else
                                    tb.BasePipes.Gaz = fp.GasPipesize
                                    tb.BasePipes.Discharge = fp.DischargeSize
                                    tb.BasePipes.Liquid = fp.Liquidsize
                                    tb.IsSelectedByKW = False
                                End If
                            Else
                                ' As in the two-way case, non-default main pipe and branch rows
                                ' are passed over in favor of the next row.
                                If pTable Is FixedDatas.Piping_Mainpipe OrElse pTable Is FixedDatas.Piping_BranchToBranch Then
                                    Continue For
                                End If

                                tb.BasePipes.Gaz = fp.GasPipesize
                                tb.BasePipes.Discharge = fp.DischargeSize
                                tb.BasePipes.Liquid = fp.Liquidsize
                                tb.IsSelectedByKW = False
                            End If

                            ' Only a tube hanging directly from the outdoor unit takes the balance
                            ' pipe size.
                            If upType = ObjectTypeKeys.室外機 Then
                                BalancePipeSize = fp.Balancesize
                            End If

                            '2018/11/14 冷媒回収対象地域なら設定し条件は＆Rの場合の高低差制約の条件をそのまま反映する
                            If IsRefrigerantSavingRegion() AndAlso _refrigerantSaveForSHRMe AndAlso
                                    fp.RefrigerantSaveLength <> 0 AndAlso fp.RefrigerantSaveH1 <> 0 AndAlso fp.RefrigerantSaveLiquidSize <> 0 Then

                                ' Three-way saving also needs _refrigerantSaveForSHRMe. Apart from
                                ' that, it uses the same zero-length, total length and H1 checks
                                ' as the two-way saving block.
                                Dim forH As New List(Of Tube)

                                Dim tLen2 As Decimal = _connection.GetMainTubeLength(_mainTube, False, Nothing, forH)

                                If Not forH.Where(Function(item) item.Length = 0).Any AndAlso tLen2 <= fp.RefrigerantSaveLength Then
                                    Dim h1Diff As Decimal = GetElevDiff_H1()
                                    If h1Diff > -1 AndAlso h1Diff <= fp.RefrigerantSaveH1 Then
                                        tb.BasePipes.Liquid = fp.RefrigerantSaveLiquidSize
                                    End If
                                End If

                            End If

                            ' For SHRM_u on the main pipe table, a size-up takes the first main
                            ' pipe entry, in key order, with the same table key and a larger
                            ' capacity. If that entry is missing or lacks any of the three sizes,
                            ' the current row's sizes stay.
                            If isSHRM_u AndAlso pTable Is FixedDatas.Piping_Mainpipe Then
                                If IsSHRM_u_MainpiprSizeup() Then
                                    Dim upSize As FixedPipingBase = (From mp In FixedDatas.Piping_Mainpipe
                                                                     Where mp.Value.PipingTableKey = pTableKey AndAlso mp.Value.CapacityHP > fp.CapacityHP).FirstOrDefault.Value
                                    If upSize Is Nothing OrElse upSize.GasPipesize = 0 OrElse upSize.DischargeSize = 0 OrElse upSize.Liquidsize = 0 Then
                                        Exit For
                                    End If
                                    tb.BasePipes.Gaz = upSize.GasPipesize
                                    tb.BasePipes.Discharge = upSize.DischargeSize
                                    tb.BasePipes.Liquid = upSize.Liquidsize
                                    Exit For
                                End If

                                ' Each path through this SHRM_u block ends the loop, so no larger
                                ' row is tried after it.
                                If Not PipeSizeDown_SHRM_u OrElse fp.RefrigerantSaveLength = 0 OrElse
                                    fp.RefrigerantSaveH1 = 0 OrElse fp.RefrigerantSaveLiquidSize = 0 Then
                                    Exit For
                                End If

                                'IT9 1317排気サイズの時、50mかつ@H1,36.8mなら液サイズが19.1の選択が可能
                                Dim chki As SystemCheckList.CheckItem = Nothing
                                ' The liquid size-down needs check item 1034 to exist, its value
                                ' to be within the row's H1 limit, and tb's own length to be
                                ' within the save length. If any of these fails, the row's normal
                                ' liquid size stays.
                                If Not ErrorCheckClass.Results.GetItemByItemKey(1034, chki) OrElse chki.Value > fp.RefrigerantSaveH1 OrElse
                                    tb.Length > fp.RefrigerantSaveLength Then
                                    Exit For
                                End If
                                tb.BasePipes.Liquid = fp.RefrigerantSaveLiquidSize
                                Exit For
                            End If

                            ' For other systems, liquid size-down applies only under
                            ' PipeSizedownSMMSu or PipeSizeDownR32JP, when the row has saving data
                            ' and the main length is within the save length. Every path here ends
                            ' the loop.
                            If (Not PipeSizedownSMMSu AndAlso Not PipeSizeDownR32JP) OrElse
                                fp.RefrigerantSaveLength = 0 OrElse fp.RefrigerantSaveLiquidSize = 0 Then
                                Exit For
                            End If

                            If _connection.GetMainTubeLength(_mainTube, False) > fp.RefrigerantSaveLength Then
                                Exit For
                            End If

                            tb.BasePipes.Liquid = fp.RefrigerantSaveLiquidSize
                            Exit For
                        End If

                    End If
                Next

                ' Reverse-up lookup: candidates are rows for this key with capacity at least
                ' overCapacityHP. When _pmvKits holds any entry, they are further limited to
                ' reverse-up rows.
                If HPOver AndAlso overCapacityHP <> 0 Then
                    Dim hasPmvKits As Boolean = _pmvKits.Any
                    Dim qrs2 = From fpr In pTable.Values
                               Where fpr.PipingTableKey = pTableKey AndAlso fpr.CapacityHP >= overCapacityHP AndAlso
                                   (Not hasPmvKits OrElse fpr.ReverseUP)

                    If qrs2.Any Then
                        '2017/12/06 同時2系統のとき、能力段数Upを設定　近いものを採用
                        Dim pTestList As New List(Of Tube)

                        ' Measures the main run with the second argument True and collects its
                        ' tubes into pTestList. Both the length check and the zero-length check
                        ' use these results.
                        Dim osTube As Decimal = _connection.GetMainTubeLength(Me._mainTube, True, Nothing, pTestList) '2系統パイプ長

                        ' If any tube on the run has length 0, the first candidate's gas size and
                        ' saving liquid size are applied without any length or H1 test.
                        If pTestList.Where(Function(item) item.Length = 0).Any Then
                            tb.BasePipes.Gaz = qrs2.First.GasPipesize
                            tb.BasePipes.Liquid = qrs2.First.RefrigerantSaveLiquidSize
                        Else
                            ' Each candidate writes its standard sizes in turn, and the first one
                            ' within both the save length and the H1 limit takes the saving liquid
                            ' size and stops. For example, with osTube 40, H1 5 and candidates
                            ' limited to 30/10 then 50/10, the second candidate wins. If none
                            ' fits, the last candidate's sizes remain. An H1 of -1 or less leaves
                            ' tb untouched here.
                            Dim h1 As Decimal = GetElevDiff_H1()
                            If h1 > -1 Then
                                For Each fp2 As FixedPipingBase In qrs2
                                    tb.BasePipes.Gaz = fp2.GasPipesize
                                    tb.BasePipes.Liquid = fp2.Liquidsize

                                    If osTube <= fp2.RefrigerantSaveLength AndAlso h1 <= fp2.RefrigerantSaveH1 Then
                                        tb.BasePipes.Liquid = fp2.RefrigerantSaveLiquidSize
                                        Exit For
                                    End If
                                Next
                            End If
                        End If
                    End If
                End If

                ' 2009/03/26 サイズ固定分岐菅（テイクオフ）を追加
                If _systemDivision IsNot Nothing AndAlso (_systemDivision.IsRenewal OrElse _renewalMode) Then
                    ' The renewal cap applies only to branch-to-branch tubes that were not
                    ' manually sized and only when a main tube exists. Every other case ends the
                    ' method with sizes as set above.
                    If tb.Renewal_ManualSized OrElse pTable IsNot FixedDatas.Piping_BranchToBranch OrElse _mainTube Is Nothing Then Exit Sub

                    ' The flags are cleared first, so a flag only stays set when this pass
                    ' actually capped that pipe to the main tube.
                    tb.SameMainPipeG_AutoPiping = False
                    tb.SameMainPipeL_AutoPiping = False
                    tb.SameMainPipeD_AutoPiping = False

                    '配管サイズ固定判定
                    Dim isFix As Boolean = False

                    ' Capping applies only when tb still has its recorded standard sizes,
                    ' including discharge for three-way tubes. A tube whose sizes were changed
                    ' away from the standard ones is returned as it is.
                    If tb.BasePipes.Gaz = tb.StandardGasPipeSize AndAlso
                        tb.BasePipes.Liquid = tb.StandardLiquidPipeSise Then
                        If tb.Type = TubeTypes._3Way Then
                            If tb.BasePipes.Discharge = tb.StandardDisPipeSize Then isFix = True
                        Else
                            isFix = True
                        End If
                    End If
                    If isFix = False Then Exit Sub


                    'ガス管判定
                    If tb.BasePipes.Gaz > _mainTube.BasePipes.Gaz Then
                        ' The gas size is capped at the main tube's. The flag records that the
                        ' current gas size came from the main pipe rather than from the table.
                        tb.BasePipes.Gaz = _mainTube.BasePipes.Gaz

                        tb.SameMainPipeG_AutoPiping = True
                    End If

                    '液体管判定
                    If tb.BasePipes.Liquid > _mainTube.BasePipes.Liquid Then
                        ' The liquid size is capped at the main tube's in the same way, with its
                        ' own flag.
                        tb.BasePipes.Liquid = _mainTube.BasePipes.Liquid

                        tb.SameMainPipeL_AutoPiping = True
                    End If

                    'ディスチャージ管判定
                    If tb.Type = TubeTypes._3Way Then
                        If tb.BasePipes.Discharge > _mainTube.BasePipes.Discharge Then
                            ' Discharge exists only on three-way tubes, so only those are capped
                            ' and flagged here.
                            tb.BasePipes.Discharge = _mainTube.BasePipes.Discharge

                            tb.SameMainPipeD_AutoPiping = True
                        End If
                    End If
                Else
                    ' Outside renewal, a branch tube is never larger than the main tube in any
                    ' pipe. For example, gas 19.05 against main gas 15.88 becomes 15.88. No flags
                    ' are set on this path.
                    If pTable Is FixedDatas.Piping_BranchToBranch AndAlso _mainTube IsNot Nothing Then
                        If tb.BasePipes.Gaz > _mainTube.BasePipes.Gaz Then tb.BasePipes.Gaz = _mainTube.BasePipes.Gaz
                        If tb.BasePipes.Liquid > _mainTube.BasePipes.Liquid Then tb.BasePipes.Liquid = _mainTube.BasePipes.Liquid
                        If tb.Type = TubeTypes._3Way Then
                            If tb.BasePipes.Discharge > _mainTube.BasePipes.Discharge Then tb.BasePipes.Discharge = _mainTube.BasePipes.Discharge
                        End If

                        ' For the U-type 9999 row, the liquid size is raised to the main tube's.
                        ' After the cap above, this makes the liquid size equal to the main liquid
                        ' size.
                        If RenewalMain = True AndAlso Me._mainTube.BasePipes.Liquid > tb.BasePipes.Liquid Then tb.BasePipes.Liquid = _mainTube.BasePipes.Liquid
                    End If
                End If

            End If
        End If

    End Sub

End Class
