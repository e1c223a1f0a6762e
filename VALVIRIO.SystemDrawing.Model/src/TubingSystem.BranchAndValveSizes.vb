' Picks catalogue rows from the FixedDatas tables as masters for a tubing system's fittings
' (branches, header joints, flow selectors, PMV kits and shutoff valves), and sets branch images
' from the direction of their attached tube. For each fitting a dispatcher reads PipingFactor and
' calls a Base routine with the HP or the kW measure. HP and CoolKW prefer their own measure, and
' MoreThin compares the Order of both results. Most Base routines scan their table in stored order
' and take the first row whose rating is strictly above the downstream or unit capacity, so the
' table's row order decides the size. They share the system division, the outdoor-unit master and
' Connection's capacity totals, and header sizing also writes error fields onto the HeaderJoint.
Imports Belnedex.CadDrawing
Imports Belnedex.DrawingObjects
Imports System.Drawing
Imports VALVIRIO.SystemDrawing.GlobalModule

Partial Public Class TubingSystem
    Inherits DocumentDataCountKeyObjectItemBase(Of TubingSystems, TubingSystem)

#Region "関数"
    ''' <summary>
    ''' Only branches that are neither Triple nor Tees_Top are oriented. The attached tube is the
    ''' sole out item if there is exactly one, otherwise the first in item. The polyline segment
    ''' that leaves the branch gives the tube's direction, and the branch is set to face the
    ''' opposite way. For example, a tube running left gets AutomaticDirection Right and the
    ''' "tc_branch_Right" image. The polyline needs at least two vertexes.
    ''' </summary>
    Private Sub SetBanchImage(ByVal br As Branch)
        If br.Direction <> ManualBranchDirectionKeys.Triple AndAlso br.Direction <> ManualBranchDirectionKeys.Tees_Top Then
            Dim targetTube As Tube = Nothing
            If br.OutItems.Count = 1 AndAlso TypeOf br.OutItems(0) Is Tube Then
                targetTube = CType(br.OutItems(0), Tube)
            ElseIf br.InItems.Count > 0 AndAlso TypeOf br.InItems(0) Is Tube Then
                targetTube = CType(br.InItems(0), Tube)
            End If

            If targetTube IsNot Nothing AndAlso targetTube.Shape IsNot Nothing Then
                Dim line As SdoPolylineShape = targetTube.Shape
                Dim basePoint, nextPoint As SdoPoint
                ' If the pin sits on the first vertex, the tube starts at the branch. Otherwise
                ' the tube's last vertex is taken as the branch end without checking it against
                ' the pin.
                If br.Shape.Pin.Identical(line.Vertexes.Item(0)) Then
                    basePoint = line.Vertexes.Item(0)
                    nextPoint = line.Vertexes.Item(1)
                Else
                    basePoint = line.Vertexes.Item(line.Vertexes.Count - 1)
                    nextPoint = line.Vertexes.Item(line.Vertexes.Count - 2)
                End If

                ' Each of the four tube directions maps to the opposite automatic direction. Any
                ' other result leaves the branch's direction and image unchanged.
                Select Case GetLineDirection(br.Shape.Pin, basePoint, nextPoint)
                    Case TubeDirectionKeys.Left
                        br.AutomaticDirection = AutomaticBranchDirectionKeys.Right
                        br.Shape.Image = Me.Document.ImageManager.GetImage("tc_branch_Right")
                    Case TubeDirectionKeys.Top
                        br.AutomaticDirection = AutomaticBranchDirectionKeys.Down
                        br.Shape.Image = Me.Document.ImageManager.GetImage("tc_branch_down")
                    Case TubeDirectionKeys.Right
                        br.AutomaticDirection = AutomaticBranchDirectionKeys.Left
                        br.Shape.Image = Me.Document.ImageManager.GetImage("tc_branch_left")
                    Case TubeDirectionKeys.Bottom
                        br.AutomaticDirection = AutomaticBranchDirectionKeys.Up
                        br.Shape.Image = Me.Document.ImageManager.GetImage("tc_branch_top")
                End Select
            End If
        End If
    End Sub

    ''' <summary>
    ''' 指定された配管のサイズをセットしてマスターを返す
    ''' </summary>
    ''' <param name="br">セットする対象の管</param>
    ''' <param name="capaHP">容量(HP)</param>
    ''' <param name="capaKW">容量(kW)</param>
    ''' <param name="betweenOu">OU間配管？</param>
    Public Function SetBranchSize(ByVal br As Branch, ByVal capaHP As Double, ByVal capaKW As Decimal, Optional ByVal betweenOu As Boolean = False _
        ) As FixedBranch
        ' HP and CoolKW look up their own measure first and fall back to the other measure if it
        ' finds nothing. MoreThin computes both and, when both Orders are positive, returns the
        ' lower Order, with ties going to the kW row. For example, an HP row with Order 3 and a kW
        ' row with Order 2 returns the kW row. If either Order is not positive, the HP row wins.
        ' An unrecognised factor returns Nothing.
        Dim resA As FixedBranch = Nothing
        Dim resB As FixedBranch = Nothing

        Select Case PipingFactor
            Case PipingFactors.HP
                resA = SetBranchSizeBase(capaHP, br, betweenOu, False)
                If resA Is Nothing Then
                    resB = SetBranchSizeBase(capaKW, br, betweenOu, True)
                    If resB Is Nothing Then Exit Select
                    Return resB
                End If
                Return resA

            Case PipingFactors.CoolKW
                resB = SetBranchSizeBase(capaKW, br, betweenOu, True)
                If resB Is Nothing Then
                    resA = SetBranchSizeBase(capaHP, br, betweenOu, False)
                    If resA Is Nothing Then Exit Select
                    Return resA
                End If
                Return resB

            Case PipingFactors.MoreThin
                resA = SetBranchSizeBase(capaHP, br, betweenOu, False)
                resB = SetBranchSizeBase(capaKW, br, betweenOu, True)
                If resA Is Nothing Then
                    Return resB
                Else
                    If resB Is Nothing Then
                        Return resA
                    End If
                    If resA.Order > 0 AndAlso resB.Order > 0 Then
                        If resB.Order <= resA.Order Then
                            Return resB
                        Else
                            Return resA
                        End If
                    Else
                        Return resA
                    End If
                End If


        End Select
        Return Nothing

    End Function

    Public Function SetBranchSizeBase(ByVal capacity As Double, ByVal br As Branch, Optional ByVal betweenOu As Boolean = False, Optional ByVal isKW As Boolean = False) As FixedBranch
        Dim res As FixedBranch

        Dim olderBranch As FixedBranch = Nothing
        Dim resultBranch As FixedBranch = Nothing

        ' The load is rounded to two decimals away from zero (10.125 becomes 10.13) before the
        ' strict greater-than test against table ratings.
        capacity = Math.Round(capacity, 2, MidpointRounding.AwayFromZero)

        Dim om As FixedOutdoorUnit = GetSystemOuMaster()
        If om IsNot Nothing Then
            ' The outdoor unit's designated Y branch overrides sizing. It is returned whatever the
            ' capacity or measure, provided it exists in the table and lists this system's
            ' division.
            If om.DesignateYBranch <> 0 Then
                If FixedDatas.Branches.Contains(om.DesignateYBranch) = True Then
                    olderBranch = FixedDatas.Branches(om.DesignateYBranch)
                    If olderBranch.DivisionKeys.Contains(Me._systemDivision.Key) = True Then
                        Return olderBranch
                    End If
                End If
            End If
        End If

        '3wayか
        Dim is3way = False

        ' A riser attached to the branch decides the 3-way flag: its own tube, else its first in
        ' item, else its first out item. Without a riser, the branch's first in or out item is
        ' used. DirectCast needs that item to be a Tube and throws InvalidCastException otherwise.
        Dim r As Riser = Me._risers.SearchRiserFromBranch(br.Key)
        If r IsNot Nothing Then
            If r.IsTube Then
                If r.Tube.Type = TubeTypes._3Way Then is3way = True
            ElseIf r.InItems.Count > 0 Then
                Dim rtube As Tube = TryCast(r.InItems(0), Tube)
                If rtube Is Nothing = False Then
                    If rtube.Type = TubeTypes._3Way Then is3way = True
                End If
            ElseIf r.OutItems.Count > 0 Then
                Dim rtube As Tube = TryCast(r.OutItems(0), Tube)
                If rtube Is Nothing = False Then
                    If rtube.Type = TubeTypes._3Way Then is3way = True
                End If
            End If
        Else
            If br.InItems.Count > 0 Then
                If DirectCast(br.InItems(0), Tube).Type = TubeTypes._3Way Then is3way = True
            ElseIf br.OutItems.Count > 0 Then
                If DirectCast(br.OutItems(0), Tube).Type = TubeTypes._3Way Then is3way = True
            End If
        End If

        ' Between-OU sizing considers only rows with ouconnect set. Other sizing considers only
        ' rows without it, and in kW mode only rows with a positive CoolCapacity. In both cases
        ' the 3-way flag must match and the rating must be strictly above the load. With ratings
        ' 10, 16 and 22.4 in that order, a load of 16 selects 22.4.
        For Each item In From mitem In FixedDatas.Branches
                         Where (betweenOu _
                         AndAlso mitem.ouconnect = True _
                         AndAlso mitem.is3way = is3way _
                         AndAlso If(isKW = True, mitem.CoolCapacity, mitem.CapacityHP) > capacity) _
                         OrElse (betweenOu = False _
                         AndAlso mitem.ouconnect = False _
                         AndAlso mitem.is3way = is3way _
                         AndAlso If(isKW = True, mitem.CoolCapacity > 0, True) _
                         AndAlso If(isKW = True, mitem.CoolCapacity, mitem.CapacityHP) > capacity)
            ' A row with no division keys applies to every division. A row with keys must include
            ' this system's division. The loop stops at the first acceptable row, so an earlier
            ' row wins even if a later one is smaller.
            If item.DivisionKeys.Count > 0 Then
                If item.DivisionKeys.Contains(_systemDivision.Key) Then
                    If isKW = True AndAlso item.CoolCapacity <= 0 Then
                    Else
                        resultBranch = item : Exit For
                    End If
                End If
            Else
                If isKW = True AndAlso item.CoolCapacity <= 0 Then
                Else
                    resultBranch = item : Exit For
                End If
            End If
        Next

        ' Nothing means no row qualified, which lets SetBranchSize fall back to the other measure.
        res = resultBranch
        Return res
    End Function

    Public Function SetHeaderSize(ByVal hj As HeaderJoint) As FixedHeaderBranch
        Dim resA As FixedHeaderBranch = Nothing
        Dim resB As FixedHeaderBranch = Nothing

        ' eur_A is set only for Africa and Europe builds whose division category is
        ' SHRM_Advance_2pipe, or SHRM_Advance_3pipe fed by a 2-way tube. It switches
        ' SetHeaderSizeBase to its capacity-ignoring path.
        Dim eur_A As Boolean = False
        Select Case GetBuildRegionKey()
            Case FirstRegionKeys.Africa, FirstRegionKeys.Europe
                If Me._systemDivision IsNot Nothing Then
                    Select Case Me._systemDivision.SystemCategoryKey
                        Case SystemTypeKeys.SHRM_Advance_3pipe
                            If hj.InItems.Count > 0 Then
                                Dim intube As Tube = TryCast(hj.InItems(0), Tube)
                                If intube IsNot Nothing Then
                                    If intube.Type = TubeTypes._2Way Then
                                        eur_A = True
                                    End If
                                End If
                            End If
                        Case SystemTypeKeys.SHRM_Advance_2pipe
                            eur_A = True
                        Case Else
                    End Select
                End If
        End Select


        ' HP and CoolKW do not fall back to the other measure for headers. Under MoreThin both
        ' lookups run and both may write error fields on hj; the kW lookup runs second, so its
        ' writes are the ones left. When both rows exist, the lower positive Order wins, with ties
        ' going to kW.
        Select Case PipingFactor
            Case PipingFactors.HP
                resA = SetHeaderSizeBase(hj, False, eur_A)
                Return resA

            Case PipingFactors.CoolKW
                resB = SetHeaderSizeBase(hj, True, eur_A)
                Return resB

            Case PipingFactors.MoreThin
                resA = SetHeaderSizeBase(hj, False, eur_A)
                resB = SetHeaderSizeBase(hj, True, eur_A)
                If resA Is Nothing Then
                Else
                    If resB Is Nothing Then
                        Return resA
                    End If
                    If resA.Order > 0 AndAlso resB.Order > 0 Then
                        If resB.Order <= resA.Order Then
                            Return resB
                        Else
                            Return resA
                        End If
                    Else
                        Return resA
                    End If
                End If

        End Select
        Return Nothing

    End Function

    ''' <summary>
    ''' The branch count comes from the current master. Without a master it comes from the shape:
    ''' more than 8 function points gives 8, otherwise 4 (10 points gives 8, 6 gives 4). The first
    ''' in item must be a Tube, otherwise Nothing is returned. Three paths are tried in order: the
    ''' eur_A path, the main-tube path against outdoor-unit limits, and the downstream-load path.
    ''' </summary>
    Public Function SetHeaderSizeBase(ByVal hj As HeaderJoint, ByVal isKW As Boolean, ByVal eur_A As Boolean) As FixedHeaderBranch
        Dim res As FixedHeaderBranch

        Dim resultHeader As FixedHeaderBranch = Nothing

        Dim selCount As Integer = 0
        If hj.Master Is Nothing Then
            If hj.Shape.FunctionPoints.Count > 8 Then
                selCount = 8
            Else
                selCount = 4
            End If
        Else
            selCount = hj.Master.BranchCount
        End If

        If hj.InItems.Count > 0 Then
            If TypeOf hj.InItems(0) Is Tube Then
                Dim intube As Tube = CType(hj.InItems(0), Tube)
                Dim is3way As Boolean = (intube.Type = TubeTypes._3Way)
                Dim krb As Boolean = False
                ' The main-tube path applies only to VRF systems. It is taken when the feeding
                ' tube is the main tube or when CheckFirst accepts the tube's first in item.
                If IsVRF = True Then
                    krb = intube.IsMainTube
                    If krb = False AndAlso intube.InItems.Count > 0 Then
                        krb = CheckFirst(intube.InItems(0))
                    End If
                End If

                ' The outdoor-unit capacity is CoolCapacity in kW mode and CapacityCode in HP
                ' mode. It stays 0 without a master, which disables both the main-tube path and
                ' the load clamp below.
                Dim ouCapacity As Decimal = 0
                Dim om As FixedOutdoorUnit = GetSystemOuMaster()
                If om Is Nothing = False Then
                    ouCapacity = If(isKW, om.CoolCapacity, om.CapacityCode)
                End If

                Dim cand As IEnumerable(Of FixedHeaderBranch)

                ' With eur_A, the first usable row with matching 3-way flag and branch count is
                ' returned regardless of load. If the downstream load exceeds that row's rating, a
                ' DownStream error is recorded, but the row is still returned. If no row matches,
                ' the other paths run.
                If eur_A = True Then
                    cand = From mitem In FixedDatas.HeaderBranches
                           Where mitem.is3way = is3way _
                           AndAlso mitem.BranchCount = selCount _
                           AndAlso mitem.IsUsable(Me.SystemDivisionKey)
                    If cand.Any = True Then
                        Dim firstitem = cand.First
                        Dim dcapa As Decimal = CDec(Connection.GetBottomConnectedIndoorUnitsCapacity(hj, CapacityKinds.ByHorsePower, CoolHeatKeys.冷房, Nothing))
                        If isKW = True Then
                            dcapa = CDec(Connection.GetBottomConnectedIndoorUnitsCapacity(hj, CapacityKinds.BykW, CoolHeatKeys.冷房, Nothing))
                        End If
                        dcapa = Math.Round(dcapa, 2, MidpointRounding.AwayFromZero)
                        Dim fcapa = If(isKW, firstitem.CoolCapacity, firstitem.CapacityHP)
                        If dcapa > fcapa Then
                            hj.ErrorState = HeaderJoint.ErrorStates.DownStream
                            hj.ErrorLimit = fcapa
                            hj.ErrorCapacity = dcapa
                        End If

                        Return cand.First
                    End If
                End If

                ' The main-tube path takes the first row whose first-OU limit is strictly above
                ' the OU capacity and returns whether or not one is found. ErrorLimit follows the
                ' last limit tried and is reset to 0 on success. For example, limits 10 then 20
                ' with an OU capacity of 20 yield Nothing, an OuCapacity error and ErrorLimit 20.
                If krb = True _
                    AndAlso ouCapacity > 0 Then
                    cand = From mitem In FixedDatas.HeaderBranches
                           Where mitem.IsUsable(Me.SystemDivisionKey) _
                           AndAlso mitem.is3way = is3way _
                           AndAlso mitem.BranchCount = selCount
                    For Each item In cand
                        Dim limit As Decimal = If(isKW, item.UseFirstOUkWLimit, item.UseFirstOUHPLimit)
                        If ouCapacity < limit Then
                            resultHeader = item
                            hj.ErrorLimit = 0
                            Exit For
                        End If
                        hj.ErrorLimit = limit
                    Next
                    If resultHeader Is Nothing = True Then
                        hj.ErrorState = HeaderJoint.ErrorStates.OuCapacity
                        hj.ErrorCapacity = ouCapacity
                    End If

                    Return resultHeader
                End If

                If resultHeader Is Nothing = True Then
                    Dim dcapa As Decimal = CDec(Connection.GetBottomConnectedIndoorUnitsCapacity(hj, CapacityKinds.ByHorsePower, CoolHeatKeys.冷房, Nothing))
                    If isKW = True Then
                        dcapa = CDec(Connection.GetBottomConnectedIndoorUnitsCapacity(hj, CapacityKinds.BykW, CoolHeatKeys.冷房, Nothing))
                    End If
                    dcapa = Math.Round(dcapa, 2, MidpointRounding.AwayFromZero)
                    ' The downstream load is capped at the outdoor-unit capacity when one is
                    ' known. A load of 30 under a 24 unit is sized as 24.
                    If ouCapacity > 0 _
                        AndAlso dcapa > ouCapacity Then
                        dcapa = ouCapacity
                    End If

                    Dim errstoped As Boolean = False
                    For Each item In From mitem In FixedDatas.HeaderBranches
                                     Where mitem.IsUsable(Me.SystemDivisionKey) _
                                     AndAlso mitem.is3way = is3way _
                                     AndAlso mitem.BranchCount = selCount
                        Dim limit As Decimal = If(isKW, item.CoolCapacity, item.CapacityHP)
                        Dim errlimit As Decimal = 0D
                        ' For eur_A, a row rated exactly 14.2 or 40 is treated as unbounded (999)
                        ' so that it fits any load. A load above its real rating is still reported
                        ' as a DownStream error with that rating as the limit.
                        If eur_A Then
                            If limit = 14.2 OrElse limit = 40D Then
                                If dcapa > limit Then
                                    errlimit = limit
                                End If
                                limit = 999
                            End If
                        End If
                        ' The load must be strictly below the rating. Each rejected row leaves its
                        ' rating in ErrorLimit, so after a full miss ErrorLimit holds the last
                        ' row's rating. Success clears ErrorLimit to 0 unless an eur_A override
                        ' error applies.
                        If dcapa < limit Then
                            resultHeader = item
                            hj.ErrorLimit = 0
                            hj.ErrorLimit = 0
                            If errlimit <> 0 Then
                                hj.ErrorState = HeaderJoint.ErrorStates.DownStream
                                hj.ErrorLimit = errlimit
                                hj.ErrorCapacity = dcapa
                            End If

                            errstoped = True

                            Exit For
                        End If
                        hj.ErrorLimit = limit
                    Next

                    ' errstoped is set only when a row is chosen, so a DownStream error with the
                    ' capped load is recorded only when no row fitted. Only a failure sets
                    ' ErrorState here; a success leaves it as it was.
                    If errstoped = False Then
                        If resultHeader Is Nothing = True Then
                            hj.ErrorState = HeaderJoint.ErrorStates.DownStream
                            hj.ErrorCapacity = dcapa
                        End If
                    End If
                End If
            End If
        End If

        res = resultHeader
        Return res
    End Function

    ''' <summary>
    ''' The Base routine works by replacing fs.Master and returns True when it set one. HP and
    ''' CoolKW retry with the other measure on False. MoreThin runs kW first, then HP.
    ''' </summary>
    Private Sub SetFlowSelectorSize(ByVal fs As FlowSelector)
        Select Case PipingFactor
            Case PipingFactors.HP
                If SetFlowSelectorSizeBase(fs, False) = False Then
                    SetFlowSelectorSizeBase(fs, True)
                End If
            Case PipingFactors.CoolKW
                If SetFlowSelectorSizeBase(fs, True) = False Then
                    SetFlowSelectorSizeBase(fs, False)
                End If
            Case PipingFactors.MoreThin
                SetFlowSelectorSizeBase(fs, True)
                If fs.Master Is Nothing Then
                    SetFlowSelectorSizeBase(fs, False)
                Else
                    ' The HP pass matches against the master the kW pass just set. The kW row is
                    ' restored when both Orders are positive and the kW Order is not greater than
                    ' the HP Order.
                    Dim oldItem = fs.Master
                    SetFlowSelectorSizeBase(fs, False)
                    If fs.Master Is Nothing = False Then
                        If oldItem.Order > 0 Then
                            If fs.Master.Order > 0 Then
                                If oldItem.Order <= fs.Master.Order Then
                                    fs.Master = oldItem
                                End If
                            End If
                        End If
                    End If
                End If
        End Select
    End Sub

    ''' <summary>
    ''' No outdoor units, or a division that is not 3-way, returns False with the master untouched.
    ''' An existing master is required, because sizing stays within its multi flag, branch count and
    ''' series. The table is narrowed to 3-way rows for the document's second region, its cycle and
    ''' the system division.
    ''' </summary>
    Private Function SetFlowSelectorSizeBase(ByVal fs As FlowSelector, ByVal isKW As Boolean) As Boolean
        If OutdoorUnits.Count = 0 OrElse (SystemDivision IsNot Nothing AndAlso Not SystemDivision.Is3way) Then
            Return False
        End If

        Dim olderItem As FixedFlowSelector = Nothing

        Dim dcapa As Double = Connection.GetBottomConnectedIndoorUnitsCapacity(fs, CapacityKinds.ByHorsePower, CoolHeatKeys.冷房, Nothing)
        If isKW = True Then
            dcapa = Connection.GetBottomConnectedIndoorUnitsCapacity(fs, CapacityKinds.BykW, CoolHeatKeys.冷房, Nothing)
        End If

        Dim ref As FixedFlowSelector = Nothing
        If fs.Master Is Nothing Then
            Return False
        Else
            Dim regionKey = Document.Properties.SecondRegion
            Dim cycleKey = Document.Properties.Cycle
            Dim divisionKey = SystemDivisionKey
            Dim cand = From item In FixedDatas.FlowSelectors
                       Where item.is3way = 1 _
                       AndAlso item.SecondRegions.Contains(regionKey) _
                       AndAlso item.Cycle.Contains(cycleKey) _
                       AndAlso item.DivisionKeys.Contains(divisionKey)
            ' For non-multi rows, the first whose rating is strictly above the load wins. ref
            ' keeps the last matching row, so a multi selector, or a load above every rating, ends
            ' on the last matching row in table order. With ratings 6, 10 and 14, a load of 12
            ' gives 14 and a load of 20 also gives 14.
            For Each f In cand
                If fs.Master.IsMulti = f.IsMulti AndAlso fs.Master.BranchCount = f.BranchCount AndAlso fs.Master.SeriesKey = f.SeriesKey Then
                    ref = f
                    If f.IsMulti = False Then
                        Dim ccapa As Double = If(isKW, f.CoolCapacity, f.CapacityHP)
                        If ccapa > dcapa Then
                            olderItem = f
                            Exit For
                        End If
                    End If
                End If
            Next
            If olderItem Is Nothing Then
                If ref Is Nothing = False Then
                    fs.Master = ref
                    Return True
                End If
                Return False
            Else
                fs.Master = olderItem
                Return True
            End If
        End If
    End Function

    ''' <summary>
    ''' The Base routine does not report success and never clears Master, so the fallback and
    ''' MoreThin tests read pmv.Master, which may be the value from before the call. MoreThin keeps
    ''' the kW row when both Orders are positive and the kW Order is not greater than the HP Order.
    ''' </summary>
    Public Sub SetPMVSize(ByVal pmv As PmvKit)
        Select Case PipingFactor
            Case PipingFactors.HP
                SetPMVSizeBase(pmv, False)
                If pmv.Master Is Nothing Then
                    SetPMVSizeBase(pmv, True)
                End If
            Case PipingFactors.CoolKW
                SetPMVSizeBase(pmv, True)
                If pmv.Master Is Nothing Then
                    SetPMVSizeBase(pmv, False)
                End If
            Case PipingFactors.MoreThin
                SetPMVSizeBase(pmv, True)
                If pmv.Master Is Nothing Then
                    SetPMVSizeBase(pmv, False)
                Else
                    Dim oldItem = pmv.Master
                    SetPMVSizeBase(pmv, False)
                    If pmv.Master Is Nothing = False Then
                        If oldItem.Order > 0 Then
                            If pmv.Master.Order > 0 Then
                                If oldItem.Order <= pmv.Master.Order Then
                                    pmv.Master = oldItem
                                End If
                            End If
                        End If
                    End If
                End If
        End Select
    End Sub

    ''' <summary>
    ''' The kit is sized against the owner indoor unit's own capacity, not a downstream total. Rows
    ''' are first restricted to the system's PMVKitSeries. A row is then accepted only if its series
    ''' is the one paired with the unit's SpecificPMV (Mini_PMVD to Medium_PMV, Medium_PMV to
    ''' DualMedium_PMV, Large_PMV to Mini_PMVD), or equals PMVKitSeries for other values. The first
    ''' accepted row whose rating is strictly above the unit's capacity becomes the master; with no
    ''' such row the master is unchanged.
    ''' </summary>
    Public Sub SetPMVSizeBase(ByVal pmv As PmvKit, ByVal isKW As Boolean)
        If pmv.OwnerIndoorUnit Is Nothing = False Then
            Dim mi As FixedIndoorUnit = pmv.OwnerIndoorUnit.Master
            If mi Is Nothing = False Then
                Dim cand = From item In FixedDatas.PMVKits
                           Where item.SeriesKey = Me.PMVKitSeries
                For Each item In cand
                    Dim sameGroup As Boolean = False
                    Select Case mi.SpecificPMV
                        Case PmvSeriesKey.Mini_PMVD
                            If item.SeriesKey = PmvSeriesKey.Medium_PMV Then sameGroup = True
                        Case PmvSeriesKey.Medium_PMV
                            If item.SeriesKey = PmvSeriesKey.DualMedium_PMV Then sameGroup = True
                        Case PmvSeriesKey.Large_PMV
                            If item.SeriesKey = PmvSeriesKey.Mini_PMVD Then sameGroup = True
                        Case Else
                            If Me.PMVKitSeries = item.SeriesKey Then sameGroup = True
                    End Select
                    If sameGroup = True Then
                        If isKW = True Then
                            If mi.CoolCapacity < item.CoolCapacity Then
                                pmv.Master = item
                                Exit For
                            End If
                        Else
                            If mi.CapacityCode < item.Capacity Then
                                pmv.Master = item
                                Exit For
                            End If
                        End If
                    End If
                Next
            End If
        End If
    End Sub

    ''' <summary>
    ''' HPUsing and KWUsing record whether the division has any visible HP or kW valve rows, and a
    ''' measure is looked up only if it has rows. Without a division both stay False and both
    ''' masters stay Nothing.
    ''' </summary>
    Public Sub SetShutoffValveMaster(ByVal shv As ShutoffValve)

        Dim HPUsing = False
        Dim KWUsing = False

        If Me._systemDivision IsNot Nothing Then
            HPUsing = Aggregate sd In From sdItem In FixedDatas.ShutoffValves _
            Where sdItem.HideFlag = False _
            AndAlso sdItem.IskW = False _
            AndAlso sdItem.DivisionKeys.Contains(Me._systemDivision.Key) _
            Into Any()

            KWUsing = Aggregate sd In From sdItem In FixedDatas.ShutoffValves _
            Where sdItem.HideFlag = False _
            AndAlso sdItem.IskW = True _
            AndAlso sdItem.DivisionKeys.Contains(Me._systemDivision.Key) _
            Into Any()
        End If

        Dim HPMaster As FixedShutoffValve = Nothing
        Dim KWMaster As FixedShutoffValve = Nothing

        If HPUsing = True Then HPMaster = Me.SetShutoffValveBase(shv, False)
        If KWUsing = True Then KWMaster = Me.SetShutoffValveBase(shv, True)

        ' Under HP, the HP result is assigned, even Nothing, unless the division has only kW rows.
        ' In that case the kW result is used when found. CoolKW mirrors this. MoreThin takes the
        ' lower Order with ties going to kW, has no positive-Order check, and leaves Master
        ' unchanged when both are Nothing.
        Select Case PipingFactor
            Case PipingFactors.HP
                If HPUsing = False AndAlso KWUsing Then
                    If KWMaster Is Nothing = False Then
                        shv.Master = KWMaster
                        Exit Sub
                    End If
                Else
                    shv.Master = HPMaster
                    Exit Sub
                End If

            Case PipingFactors.CoolKW
                If KWUsing = False AndAlso HPUsing Then
                    If HPMaster Is Nothing = False Then
                        shv.Master = HPMaster
                        Exit Sub
                    End If
                Else
                    shv.Master = KWMaster
                    Exit Sub
                End If

            Case PipingFactors.MoreThin
                If HPMaster Is Nothing Then
                    If KWMaster Is Nothing = False Then
                        shv.Master = KWMaster
                        Exit Sub
                    End If
                Else
                    If KWMaster Is Nothing Then
                        shv.Master = HPMaster
                    Else
                        If HPMaster.Order < KWMaster.Order Then
                            shv.Master = HPMaster
                        Else
                            shv.Master = KWMaster
                        End If
                    End If
                End If
        End Select
    End Sub

    ''' <summary>
    ''' The valve is sized by the capacity below its first out item, which must be a Tube. Nothing
    ''' is returned without a division or such a tube.
    ''' </summary>
    Public Function SetShutoffValveBase(ByVal shv As ShutoffValve, ByVal isKW As Boolean) As FixedShutoffValve
        Dim res As FixedShutoffValve

        Dim resultItem As FixedShutoffValve = Nothing

        Dim outtube As Tube = Nothing
        If shv.OutItems.Count > 0 Then
            outtube = TryCast(shv.OutItems(0), Tube)
        End If

        If Me._systemDivision Is Nothing OrElse outtube Is Nothing Then
            Return resultItem
        End If

        Dim capa As Decimal = CDec(Me._connection.GetBottomConnectedIndoorUnitsCapacity(outtube, If(isKW, CapacityKinds.BykW, CapacityKinds.ByHorsePower), CoolHeatKeys.冷房, Nothing))

        Dim cand = From item In FixedDatas.ShutoffValves
                   Where item.DivisionKeys.Contains(Me._systemDivision.Key) _
                   AndAlso item.HideFlag = False _
                   AndAlso item.IskW = isKW

        If cand.Any = True Then
            ' Candidates are visible rows of this division and measure, in table order. The first
            ' rating strictly above the load wins, so a load equal to a rating moves to the next
            ' row.
            For Each item In cand
                Dim capa1 As Decimal = If(isKW, item.CoolCapacity, item.CapacityHP)
                If capa < capa1 Then
                    resultItem = item
                    Exit For
                End If
            Next
            ' When no rating exceeds the load, the last visible division valve of this unit in table
            ' order is used, so the result is Nothing only if there is none. With ratings 10, 20 and
            ' 28, a load of 30 gets the 28 valve.
            If resultItem Is Nothing Then
                resultItem = cand.Last
            End If
        End If
        res = resultItem
        Return res
    End Function

#End Region

#Region "プロパティ"

    Public Property InterlockingDeleteLines As New List(Of SdoShape)

#End Region

#Region "イベント"
#End Region

End Class
