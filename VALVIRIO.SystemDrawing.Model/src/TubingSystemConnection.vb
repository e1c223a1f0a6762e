' Rebuilds and queries the links between the parts of a TubingSystem (units, tubes, branches,
' risers), which are kept as paired InItems and OutItems lists that every method here reads or
' rewrites. RefreshConnections is the main entry point: it either hands off to RefreshConnectLC or
' RefreshConnectLPAC, or clears all links and walks the drawing from the first outdoor unit, floor
' by floor through risers, then runs post-passes for line tips, flow-selector duplicates and
' overloaded branches. RefreshOutdoorUnitConnectionTubes separately regenerates the tubes and
' branches that join two to five outdoor units into one chain ending at MainTube. It carries over
' earlier objects' attributes by matching key. The length queries then walk these links from the
' outdoor tees branch or from MainTube to find the farthest outdoor or indoor units.
Imports VALVIRIO.SystemDrawing.Model.GlobalModule
Imports Belnedex.CadDrawing
Imports Belnedex.DrawingObjects

Partial Public Class TubingSystemConnection

    ''' <summary>
    ''' The system whose collections every method reads and rewrites; it is set once in the
    ''' constructor.
    ''' </summary>
    Protected _tubingSystem As TubingSystem
    ''' <summary>
    ''' Fixed rank per indoor unit category, filled in the constructor with the values 1, 2 or 5.
    ''' Categories not added have no entry, so reading one through the indexer would throw
    ''' KeyNotFoundException.
    ''' </summary>
    Private _ranks As Dictionary(Of GlobalModule.IndoorUnitCategoryKeys, Integer)

    ''' <summary>
    ''' A list to track objects whose tube types have already been refreshed to avoid infinite loops.
    ''' </summary>
    Private _loopCheckerRefreshTubeType As List(Of Object)

    Public Property IsTeesError As Boolean = False

    ''' <summary>
    ''' Stores the system and builds the rank table; the ranks are the same for every system passed
    ''' in.
    ''' </summary>
    Public Sub New(ByVal ts As TubingSystem)
        MyBase.New()
        _tubingSystem = ts
        _ranks = New Dictionary(Of IndoorUnitCategoryKeys, Integer)
        ' Dictionary.Add throws on a duplicate key, so each category may be listed only once here.
        _ranks.Add(IndoorUnitCategoryKeys.天井カセット形４方向, 1)
        _ranks.Add(IndoorUnitCategoryKeys.天井カセット形２方向, 1)
        _ranks.Add(IndoorUnitCategoryKeys.天井カセット形１方向, 1)
        _ranks.Add(IndoorUnitCategoryKeys.高天井用１方向カセット形, 1)
        _ranks.Add(IndoorUnitCategoryKeys.天井ビルトインカセット形, 2)
        _ranks.Add(IndoorUnitCategoryKeys.ビルトインオールダクト形, 2)
        _ranks.Add(IndoorUnitCategoryKeys.天井埋込形, 2)
        _ranks.Add(IndoorUnitCategoryKeys.天井吊形, 2)
        _ranks.Add(IndoorUnitCategoryKeys.天井吊形厨房用, 2)
        _ranks.Add(IndoorUnitCategoryKeys.壁掛形_マルチ, 5)
    End Sub

    ''' <summary>
    ''' Discards and recreates the outdoor-unit connection tubes and branches whenever there is a
    ''' set outdoor unit and more than one outdoor unit; otherwise it only clears them. New objects
    ''' whose key matches an old one take over its attributes through Import, so values kept on
    ''' those objects survive the rebuild as long as the keys line up.
    ''' </summary>
    Public Sub RefreshOutdoorUnitConnectionTubes()
        With _tubingSystem
            ' Counts above five still get one tube per unit, but the Select Case below has no case
            ' for them, so no branches are created or wired.
            If .SetOutdoorUnit IsNot Nothing AndAlso .OutdoorUnits.Count > 1 Then
                Dim tubeType As GlobalModule.TubeTypes = GlobalModule.TubeTypes._2Way
                If _tubingSystem.SystemDivision.Is3way Then
                    tubeType = GlobalModule.TubeTypes._3Way
                End If
                ' Old objects are snapshotted by key before the collections are cleared, because
                ' Clear drops them. Dictionary.Add throws if two old objects share a key.
                Dim oldTubes As New Dictionary(Of Integer, Tube)
                Dim oldBranches As Dictionary(Of Integer, Branch)
                Dim ouTubes As List(Of Tube)
                For Each oldTube As Tube In _tubingSystem.OuConnectTubes
                    oldTubes.Add(oldTube.Key, oldTube)
                Next
                oldBranches = New Dictionary(Of Integer, Branch)
                For Each oldBranch As Branch In _tubingSystem.OuConnectBranches
                    oldBranches.Add(oldBranch.Key, oldBranch)
                Next
                .OuConnectTubes.Clear()
                .OuConnectBranches.Clear()
                ' Reset to 0 before the tubes are sized again below.
                _tubingSystem.BalancePipeSize = 0
                ouTubes = New List(Of Tube)
                ' One tube per outdoor unit, in OutdoorUnits order, so ouTubes(i) belongs to the
                ' i-th unit. Each unit's old outputs are dropped, so it then leads only to its new
                ' tube.
                For Each ou As OutdoorUnit In .OutdoorUnits
                    Dim newTube As Tube = .OuConnectTubes.Add()
                    If oldTubes.ContainsKey(newTube.Key) Then
                        ' Import copies the old object's attributes, but its links pointed into
                        ' the old graph, so they are cleared before rewiring. This same pattern
                        ' repeats for every tube and branch created below.
                        newTube.Import(oldTubes(newTube.Key), False)
                        newTube.InItems.Clear()
                        newTube.OutItems.Clear()
                    End If
                    newTube.InItems.Add(ou)
                    ou.OutItems.Clear()
                    ou.OutItems.Add(newTube)
                    newTube.Type = tubeType
                    newTube.IsOuConnect = True
                    ouTubes.Add(newTube)
                Next
                ' 2 units join at one tee. With 3, units 2 and 3 meet at subBranch, which feeds
                ' mainBranch through connectTube, and mainBranch also takes unit 1. With 4 or 5, a
                ' chain of branches forms: each branch takes one unit plus the connect tube from
                ' the next branch, and the last branch takes the last two units.
                Select Case ouTubes.Count
                    Case 2
                        ' Both unit tubes feed this single tee, which is the only branch for two
                        ' units.
                        Dim teesBranch As Branch = .OuConnectBranches.Add()
                        If oldBranches.ContainsKey(teesBranch.Key) Then
                            teesBranch.Import(oldBranches(teesBranch.Key), False)
                            teesBranch.InItems.Clear()
                            teesBranch.OutItems.Clear()
                        End If
                        teesBranch.IsOuConnect = True
                        ouTubes(0).OutItems.Add(teesBranch)
                        teesBranch.InItems.Add(ouTubes(0))
                        ouTubes(1).OutItems.Add(teesBranch)
                        teesBranch.InItems.Add(ouTubes(1))
                        ' Unit tubes are sized with False here. In the cases below, the connect
                        ' tubes between branches are sized with True, before the unit tubes.
                        _tubingSystem.SetTubeSize(ouTubes(0), False)
                        _tubingSystem.SetTubeSize(ouTubes(1), False)
                        ' The tee gets an output only when a MainTube exists. MainTube's previous
                        ' inputs are replaced, so its sole upstream item is the outdoor tee;
                        ' without MainTube the tee has no output.
                        If _tubingSystem.MainTube IsNot Nothing Then
                            teesBranch.OutItems.Clear()
                            teesBranch.OutItems.Add(_tubingSystem.MainTube)
                            _tubingSystem.MainTube.InItems.Clear()
                            _tubingSystem.MainTube.InItems.Add(teesBranch)
                        End If
                    Case 3
                        Dim mainBranch As Branch = .OuConnectBranches.Add()
                        If oldBranches.ContainsKey(mainBranch.Key) Then
                            mainBranch.Import(oldBranches(mainBranch.Key), False)
                            mainBranch.InItems.Clear()
                            mainBranch.OutItems.Clear()
                        End If
                        Dim subBranch As Branch = .OuConnectBranches.Add()
                        If oldBranches.ContainsKey(subBranch.Key) Then
                            subBranch.Import(oldBranches(subBranch.Key), False)
                            subBranch.InItems.Clear()
                            subBranch.OutItems.Clear()
                        End If
                        mainBranch.IsOuConnect = True
                        subBranch.IsOuConnect = True
                        Dim ouTube1 As Tube = ouTubes(0)
                        Dim ouTube2 As Tube = ouTubes(1)
                        Dim ouTube3 As Tube = ouTubes(2)
                        ' Added after the three unit tubes, so it is the fourth entry in
                        ' OuConnectTubes and can only take over an old tube's attributes if that
                        ' fourth key existed before.
                        Dim connectTube As Tube = .OuConnectTubes.Add()
                        If oldTubes.ContainsKey(connectTube.Key) Then
                            connectTube.Import(oldTubes(connectTube.Key), False)
                            connectTube.InItems.Clear()
                            connectTube.OutItems.Clear()
                        End If
                        connectTube.Type = tubeType
                        connectTube.IsOuConnect = True
                        ' Resulting flow: unit 1 goes into mainBranch, while units 2 and 3 go into
                        ' subBranch, then through connectTube into mainBranch, and on to MainTube.
                        ouTube1.OutItems.Add(mainBranch)
                        ouTube2.OutItems.Add(subBranch)
                        ouTube3.OutItems.Add(subBranch)
                        mainBranch.InItems.Add(ouTube1)
                        mainBranch.InItems.Add(connectTube)
                        If _tubingSystem.MainTube IsNot Nothing Then
                            mainBranch.OutItems.Clear()
                            mainBranch.OutItems.Add(_tubingSystem.MainTube)
                            _tubingSystem.MainTube.InItems.Clear()
                            _tubingSystem.MainTube.InItems.Add(mainBranch)
                        End If
                        connectTube.InItems.Add(subBranch)
                        connectTube.OutItems.Add(mainBranch)
                        subBranch.InItems.Add(ouTube2)
                        subBranch.InItems.Add(ouTube3)
                        subBranch.OutItems.Add(connectTube)
                        ' Both branches are fully wired before any size is set.
                        _tubingSystem.SetTubeSize(connectTube, True)
                        _tubingSystem.SetTubeSize(ouTube1, False)
                        _tubingSystem.SetTubeSize(ouTube2, False)
                        _tubingSystem.SetTubeSize(ouTube3, False)
                    ' Chain for four units: units 3 and 4 feed branch3, which feeds branch2 (with
                    ' unit 2) through connectTube2, then branch1 (with unit 1) through
                    ' connectTube1, then MainTube.
                    Case 4
                        Dim branch1 As Branch = .OuConnectBranches.Add()
                        If oldBranches.ContainsKey(branch1.Key) Then
                            branch1.Import(oldBranches(branch1.Key), False)
                            branch1.InItems.Clear()
                            branch1.OutItems.Clear()
                        End If
                        Dim branch2 As Branch = .OuConnectBranches.Add()
                        If oldBranches.ContainsKey(branch2.Key) Then
                            branch2.Import(oldBranches(branch2.Key), False)
                            branch2.InItems.Clear()
                            branch2.OutItems.Clear()
                        End If
                        Dim branch3 As Branch = .OuConnectBranches.Add()
                        If oldBranches.ContainsKey(branch3.Key) Then
                            branch3.Import(oldBranches(branch3.Key), False)
                            branch3.InItems.Clear()
                            branch3.OutItems.Clear()
                        End If
                        branch1.IsOuConnect = True
                        branch2.IsOuConnect = True
                        branch3.IsOuConnect = True
                        Dim ouTube1 As Tube = ouTubes(0)
                        Dim ouTube2 As Tube = ouTubes(1)
                        Dim ouTube3 As Tube = ouTubes(2)
                        Dim ouTube4 As Tube = ouTubes(3)
                        ' The two connect tubes get the fifth and sixth places in OuConnectTubes,
                        ' after the four unit tubes.
                        Dim connectTube1 As Tube = .OuConnectTubes.Add()
                        If oldTubes.ContainsKey(connectTube1.Key) Then
                            connectTube1.Import(oldTubes(connectTube1.Key), False)
                            connectTube1.InItems.Clear()
                            connectTube1.OutItems.Clear()
                        End If
                        connectTube1.Type = tubeType
                        connectTube1.IsOuConnect = True
                        Dim connectTube2 As Tube = .OuConnectTubes.Add()
                        If oldTubes.ContainsKey(connectTube2.Key) Then
                            connectTube2.Import(oldTubes(connectTube2.Key), False)
                            connectTube2.InItems.Clear()
                            connectTube2.OutItems.Clear()
                        End If
                        connectTube2.Type = tubeType
                        connectTube2.IsOuConnect = True
                        ouTube1.OutItems.Add(branch1)
                        ouTube2.OutItems.Add(branch2)
                        ouTube3.OutItems.Add(branch3)
                        ouTube4.OutItems.Add(branch3)
                        branch1.InItems.Add(ouTube1)
                        branch1.InItems.Add(connectTube1)
                        If _tubingSystem.MainTube IsNot Nothing Then
                            branch1.OutItems.Clear()
                            branch1.OutItems.Add(_tubingSystem.MainTube)
                            _tubingSystem.MainTube.InItems.Clear()
                            _tubingSystem.MainTube.InItems.Add(branch1)
                        End If
                        connectTube1.InItems.Add(branch2)
                        connectTube1.OutItems.Add(branch1)
                        connectTube2.InItems.Add(branch3)
                        connectTube2.OutItems.Add(branch2)
                        branch2.InItems.Add(ouTube2)
                        branch2.InItems.Add(connectTube2)
                        branch2.OutItems.Add(connectTube1)
                        branch3.InItems.Add(ouTube3)
                        branch3.InItems.Add(ouTube4)
                        branch3.OutItems.Add(connectTube2)
                        ' Connect tubes are sized before the four unit tubes.
                        _tubingSystem.SetTubeSize(connectTube1, True)
                        _tubingSystem.SetTubeSize(connectTube2, True)
                        _tubingSystem.SetTubeSize(ouTube1, False)
                        _tubingSystem.SetTubeSize(ouTube2, False)
                        _tubingSystem.SetTubeSize(ouTube3, False)
                        _tubingSystem.SetTubeSize(ouTube4, False)
                    Case 5
                        ' All four branches are created before any import. OuConnectBranches was
                        ' cleared above, so the loop below visits exactly these four.
                        Dim branch1 As Branch = .OuConnectBranches.Add()
                        Dim branch2 As Branch = .OuConnectBranches.Add()
                        Dim branch3 As Branch = .OuConnectBranches.Add()
                        Dim branch4 As Branch = .OuConnectBranches.Add()
                        Dim ouTube1, ouTube2, ouTube3, ouTube4, ouTube5, connectTube1, connectTube2, connectTube3 As Tube
                        For Each ouBranch As Branch In .OuConnectBranches
                            If oldBranches.ContainsKey(ouBranch.Key) Then
                                ouBranch.Import(oldBranches(ouBranch.Key), False)
                                ouBranch.InItems.Clear()
                                ouBranch.OutItems.Clear()
                            End If
                            ouBranch.IsOuConnect = True
                        Next
                        ouTube1 = ouTubes(0)
                        ouTube2 = ouTubes(1)
                        ouTube3 = ouTubes(2)
                        ouTube4 = ouTubes(3)
                        ouTube5 = ouTubes(4)
                        ' Connect tubes take places six to eight in OuConnectTubes, after the five
                        ' unit tubes.
                        connectTube1 = .OuConnectTubes.Add()
                        If oldTubes.ContainsKey(connectTube1.Key) Then
                            connectTube1.Import(oldTubes(connectTube1.Key), False)
                            connectTube1.InItems.Clear()
                            connectTube1.OutItems.Clear()
                        End If
                        connectTube1.Type = tubeType
                        connectTube1.IsOuConnect = True
                        connectTube2 = .OuConnectTubes.Add()
                        If oldTubes.ContainsKey(connectTube2.Key) Then
                            connectTube2.Import(oldTubes(connectTube2.Key), False)
                            connectTube2.InItems.Clear()
                            connectTube2.OutItems.Clear()
                        End If
                        connectTube2.Type = tubeType
                        connectTube2.IsOuConnect = True
                        connectTube3 = .OuConnectTubes.Add()
                        If oldTubes.ContainsKey(connectTube3.Key) Then
                            connectTube3.Import(oldTubes(connectTube3.Key), False)
                            connectTube3.InItems.Clear()
                            connectTube3.OutItems.Clear()
                        End If
                        connectTube3.Type = tubeType
                        connectTube3.IsOuConnect = True
                        ' Chain for five units: units 4 and 5 feed branch4, which feeds branch3
                        ' (with unit 3) through connectTube3, then branch2 (with unit 2) through
                        ' connectTube2, then branch1 (with unit 1) through connectTube1, then
                        ' MainTube.
                        ouTube1.OutItems.Add(branch1)
                        ouTube2.OutItems.Add(branch2)
                        ouTube3.OutItems.Add(branch3)
                        ouTube4.OutItems.Add(branch4)
                        ouTube5.OutItems.Add(branch4)
                        branch1.InItems.Add(ouTube1)
                        branch1.InItems.Add(connectTube1)
                        If _tubingSystem.MainTube IsNot Nothing Then
                            branch1.OutItems.Clear()
                            branch1.OutItems.Add(_tubingSystem.MainTube)
                            _tubingSystem.MainTube.InItems.Clear()
                            _tubingSystem.MainTube.InItems.Add(branch1)
                        End If
                        branch2.InItems.Add(ouTube2)
                        branch2.InItems.Add(connectTube2)
                        branch2.OutItems.Add(connectTube1)
                        branch3.InItems.Add(ouTube3)
                        branch3.InItems.Add(connectTube3)
                        branch3.OutItems.Add(connectTube2)
                        branch4.InItems.Add(ouTube4)
                        branch4.InItems.Add(ouTube5)
                        branch4.OutItems.Add(connectTube3)
                        connectTube1.InItems.Add(branch2)
                        connectTube1.OutItems.Add(branch1)
                        connectTube2.InItems.Add(branch3)
                        connectTube2.OutItems.Add(branch2)
                        connectTube3.InItems.Add(branch4)
                        connectTube3.OutItems.Add(branch3)
                        ' The three connect tubes are sized first, then the five unit tubes.
                        _tubingSystem.SetTubeSize(connectTube1, True)
                        _tubingSystem.SetTubeSize(connectTube2, True)
                        _tubingSystem.SetTubeSize(connectTube3, True)
                        _tubingSystem.SetTubeSize(ouTube1, False)
                        _tubingSystem.SetTubeSize(ouTube2, False)
                        _tubingSystem.SetTubeSize(ouTube3, False)
                        _tubingSystem.SetTubeSize(ouTube4, False)
                        _tubingSystem.SetTubeSize(ouTube5, False)
                End Select
            Else
                ' With one or no outdoor unit, or no set outdoor unit, the connection objects are
                ' removed and the balance size is reset. The units' own OutItems are not touched
                ' here.
                .OuConnectTubes.Clear()
                .OuConnectBranches.Clear()
                _tubingSystem.BalancePipeSize = 0
            End If
        End With
    End Sub

    ''' <summary>
    ''' Does nothing while AfterEditEventCancel is True, including the post-passes at the end.
    ''' </summary>
    Public Sub RefreshConnections()
        If Not _tubingSystem.AfterEditEventCancel Then
            If _tubingSystem.IsLC OrElse _tubingSystem.IsRAC Then
                RefreshConnectLC()
            ElseIf _tubingSystem.isLargePAC Then
                RefreshConnectLPAC()
            Else
                ' Links are cleared first. The early exit below leaves everything unconnected and
                ' returns before TubingError is touched, so TubingError keeps its previous value.
                _tubingSystem.ConnectItemsClear()
                If _tubingSystem.SystemDivision Is Nothing OrElse _tubingSystem.OutdoorUnits.Count = 0 OrElse _tubingSystem.OutdoorUnits.First().Shape Is Nothing Then
                    Exit Sub
                End If
                ' TubingError is held True for the whole rebuild and replaced with the real result
                ' only at the end. An exception in between leaves it True.
                _tubingSystem.TubingError = True
                Dim hasError As Boolean = False
                ' The floor-by-floor walk applies only to building structures that have floors;
                ' everything else goes to RefreshConnectionsNonFloor.
                If _tubingSystem.FloorStructure = GlobalModule.FloorStructureKey.Building AndAlso _tubingSystem.Floors.Any() Then
                    Dim savedFloor As Floor = _tubingSystem.ActiveFloor
                    ' Three layers of the active floor are hidden during the walk and their
                    ' visibility is restored at the end. The restore runs after ActiveFloor is set
                    ' back, so ConvertToActiveFloorLayerKey resolves to the same layers that were
                    ' saved.
                    Dim layer1Visible As Boolean = _tubingSystem.SdoPage.Layers(_tubingSystem.ConvertToActiveFloorLayerKey(1)).Visible
                    _tubingSystem.SdoPage.Layers(_tubingSystem.ConvertToActiveFloorLayerKey(1)).Visible = False
                    Dim layer10Visible As Boolean = _tubingSystem.SdoPage.Layers(_tubingSystem.ConvertToActiveFloorLayerKey(10)).Visible
                    _tubingSystem.SdoPage.Layers(_tubingSystem.ConvertToActiveFloorLayerKey(10)).Visible = False
                    Dim layer11Visible As Boolean = _tubingSystem.SdoPage.Layers(_tubingSystem.ConvertToActiveFloorLayerKey(11)).Visible
                    _tubingSystem.SdoPage.Layers(_tubingSystem.ConvertToActiveFloorLayerKey(11)).Visible = False
                    ' The walk starts on the floor of the first outdoor unit, looked up in Floors
                    ' by its FloorKey, and begins from that unit's shape.
                    _tubingSystem.ActiveFloor = _tubingSystem.Floors(_tubingSystem.OutdoorUnits.First().FloorKey)
                    hasError = RefreshConnectionsByFloor(_tubingSystem.OutdoorUnits.First().Shape)
                    If Not hasError Then
                        Dim loopCount As Integer = 0
                        Dim connected As Boolean = False
                        ' A riser that has an input but no output yet marks the edge of the
                        ' connected area. Its floor is walked from its shape, and it is linked to
                        ' an upper or lower riser that has no input yet. A riser with no free
                        ' neighbour stays without outputs and is visited again on the next pass.
                        ' Passes stop when none qualify or after Risers.Count passes, so 3 risers
                        ' allow at most 3 passes.
                        Do
                            connected = False
                            For Each currentRiser As Riser In _tubingSystem.Risers
                                If currentRiser.InItems.Count > 0 AndAlso currentRiser.OutItems.Count <= 0 Then
                                    _tubingSystem.ActiveFloor = currentRiser.Floor
                                    ' RefreshConnectionsByFloor is on the left of OrElse, so it
                                    ' runs on every riser, and an earlier error is never reset to
                                    ' False.
                                    hasError = RefreshConnectionsByFloor(currentRiser.Shape) OrElse hasError
                                    If currentRiser.GetUpperRiser() IsNot Nothing AndAlso currentRiser.GetUpperRiser().InItems.Count = 0 Then
                                        currentRiser.OutItems.Add(currentRiser.GetUpperRiser())
                                        currentRiser.GetUpperRiser().InItems.Add(currentRiser)
                                    End If
                                    If currentRiser.GetLowerRiser() IsNot Nothing AndAlso currentRiser.GetLowerRiser().InItems.Count = 0 Then
                                        currentRiser.OutItems.Add(currentRiser.GetLowerRiser())
                                        currentRiser.GetLowerRiser().InItems.Add(currentRiser)
                                    End If
                                    connected = True
                                End If
                            Next
                            loopCount += 1
                        Loop While connected AndAlso loopCount < _tubingSystem.Risers.Count
                        ' For 3-way systems, tube types are refreshed from each riser's shape. A
                        ' new loop-checker list per riser keeps one riser's visited objects from
                        ' blocking another's walk.
                        If _tubingSystem.SystemDivision.Is3way Then
                            For Each currentRiser As Riser In _tubingSystem.Risers
                                _loopCheckerRefreshTubeType = New List(Of Object)
                                RefreshTubeType(currentRiser.Shape.Tag)
                            Next
                        End If
                    End If
                    ' This runs even when the walk reported an error, and after the riser pass, so
                    ' MainTube's downstream types are refreshed last.
                    If _tubingSystem.SystemDivision.Is3way AndAlso _tubingSystem.MainTube IsNot Nothing Then
                        _loopCheckerRefreshTubeType = New List(Of Object)
                        RefreshTubeType(_tubingSystem.MainTube)
                    End If
                    _tubingSystem.ActiveFloor = savedFloor
                    _tubingSystem.SdoPage.Layers(_tubingSystem.ConvertToActiveFloorLayerKey(1)).Visible = layer1Visible
                    _tubingSystem.SdoPage.Layers(_tubingSystem.ConvertToActiveFloorLayerKey(10)).Visible = layer10Visible
                    _tubingSystem.SdoPage.Layers(_tubingSystem.ConvertToActiveFloorLayerKey(11)).Visible = layer11Visible
                Else
                    hasError = RefreshConnectionsNonFloor()
                End If
                _tubingSystem.TubingError = hasError
            End If
            ' Runs for every branch above, including the LC/RAC and large-PAC paths, and sets
            ' line-tip info on every tube.
            If _tubingSystem.SdoPage.Root.IsAutoLineTipConnection Then
                For Each lineTube As Tube In _tubingSystem.Tubes
                    lineTube.SetLineTipConnectedInfo()
                Next
            End If
            ' When FSDuplicateErrHandling returns True, the whole refresh reruns recursively until
            ' it returns False. CheckUtypeMFSPorts then runs once in each nested call as the
            ' recursion unwinds.
            If FSDuplicateErrHandling() Then
                RefreshConnections()
            End If
            CheckUtypeMFSPorts()
        End If
    End Sub

    ''' <summary>
    ''' Among flow selectors that have a shape and a master with SeriesKey 1 or 5 and IsMulti set,
    ''' this counts how many of their output tubes end at each branch. Any branch reached by more
    ''' than two such tubes is detached from all its neighbours. For example, three such tubes
    ''' ending at one branch give a count of 3, so that branch is cut loose.
    ''' </summary>
    Private Sub CheckUtypeMFSPorts()
        Dim uTypeSelectors As IEnumerable(Of FlowSelector) = _tubingSystem.FlowSelectors.Where(
            Function(fs As FlowSelector) fs.Shape IsNot Nothing AndAlso fs.Master IsNot Nothing AndAlso
                (fs.Master.SeriesKey = 1 OrElse fs.Master.SeriesKey = 5) AndAlso fs.Master.IsMulti)
        If uTypeSelectors.Any() Then
            Dim branchCounts As New Dictionary(Of Branch, Integer)
            For Each selector As FlowSelector In uTypeSelectors
                ' One selector with two output tubes into the same branch adds 2 to that branch's
                ' count.
                For Each outItem As Object In selector.OutItems
                    Dim outTube As Tube = TryCast(outItem, Tube)
                    If outTube IsNot Nothing AndAlso outTube.OutItems.Count > 0 Then
                        ' Only the first output of each tube is checked; tubes with no output are
                        ' skipped.
                        Dim outBranch As Branch = TryCast(outTube.OutItems(0), Branch)
                        If outBranch IsNot Nothing Then
                            If branchCounts.ContainsKey(outBranch) Then
                                branchCounts(outBranch) += 1
                            Else
                                branchCounts.Add(outBranch, 1)
                            End If
                        End If
                    End If
                Next
            Next
            For Each pair As KeyValuePair(Of Branch, Integer) In branchCounts
                If pair.Value > 2 Then
                    ' The whole OutItems list of each input tube is cleared, not only its link to
                    ' this branch, so any other outputs those tubes had are dropped too. The same
                    ' holds for the InItems of output tubes below.
                    For Each inItem As Object In pair.Key.InItems
                        Dim inTube As Tube = TryCast(inItem, Tube)
                        If inTube IsNot Nothing Then
                            inTube.OutItems.Clear()
                        End If
                    Next
                    For Each outItem As Object In pair.Key.OutItems
                        Dim outTube As Tube = TryCast(outItem, Tube)
                        If outTube IsNot Nothing Then
                            outTube.InItems.Clear()
                        End If
                    Next
                    pair.Key.InItems.Clear()
                    pair.Key.OutItems.Clear()
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Returns the largest GetTopConnectedTubeLength between the outdoor tees branch and each
    ''' outdoor unit. It starts from 0, so with no tees branch, or only non-positive lengths, the
    ''' result is 0. Lengths 3.5 and 7.2 give 7.2.
    ''' </summary>
    Public Function GetOutdoorUnitFarthestLength(ByVal equivalent As Boolean) As Decimal
        Dim farthestLength As Decimal
        farthestLength = 0
        Dim teesBranch As Branch = GetMainPipeConnectTees()
        If teesBranch IsNot Nothing Then
            For Each ou As OutdoorUnit In _tubingSystem.OutdoorUnits
                farthestLength = Math.Max(GetTopConnectedTubeLength(teesBranch, ou, equivalent, Nothing), farthestLength)
            Next
        End If
        Return farthestLength
    End Function

    ''' <summary>
    ''' Follows the typical outdoor unit to its single output tube, then to that tube's single
    ''' output branch. It returns Nothing with one or no outdoor units, or when either step has
    ''' other than exactly one output or an output of the wrong object type.
    ''' </summary>
    Public Function GetMainPipeConnectTees() As Branch
        Dim teesBranch As Branch = Nothing
        If _tubingSystem.OutdoorUnits.Count > 1 Then
            Dim typicalUnit As OutdoorUnit = _tubingSystem.OutdoorUnits.Typical
            If typicalUnit.OutItems.Count = 1 AndAlso GlobalModule.GetObjectType(typicalUnit.OutItems(0)) = ObjectTypeKeys.配管 Then
                Dim connectTube As Tube = CType(typicalUnit.OutItems(0), Tube)
                If connectTube.OutItems.Count = 1 AndAlso GlobalModule.GetObjectType(connectTube.OutItems(0)) = ObjectTypeKeys.分岐菅 Then
                    teesBranch = CType(connectTube.OutItems(0), Branch)
                End If
            End If
        End If
        Return teesBranch
    End Function

    ''' <summary>
    ''' Measures every indoor unit against MainTube and keeps the one with the largest positive
    ''' length. Because of &gt;=, a tie goes to the later unit, so lengths 5, 8, 8 pick the third
    ''' unit. Without MainTube, or with no positive length, it returns Nothing.
    ''' </summary>
    Public Function GetFarthestIndoorUnit() As IndoorUnit
        Dim farthestUnit As IndoorUnit = Nothing
        Dim maxLength As Decimal
        If _tubingSystem.MainTube IsNot Nothing Then
            maxLength = 0
            For Each iu As IndoorUnit In _tubingSystem.IndoorUnits
                Dim tubeLength As Decimal = GetTopConnectedTubeLength(iu, _tubingSystem.MainTube, False, Nothing)
                If tubeLength > 0 AndAlso tubeLength >= maxLength Then
                    maxLength = tubeLength
                    farthestUnit = iu
                End If
            Next
        End If
        Return farthestUnit
    End Function

    ''' <summary>
    ''' Returns every indoor unit tied for the greatest length to MainTube. Unlike
    ''' GetFarthestIndoorUnit, a negative length is shifted by MainTube.Length, so -2 with a 10-long
    ''' main tube counts as 8.
    ''' </summary>
    Public Function GetFarthestIndoorUnitList() As List(Of IndoorUnit)
        Dim farthestUnits As New List(Of IndoorUnit)
        Dim maxLength As Decimal
        Dim tubeLength As Decimal
        If _tubingSystem.MainTube IsNot Nothing Then
            maxLength = 0
            For Each iu As IndoorUnit In _tubingSystem.IndoorUnits
                tubeLength = GetTopConnectedTubeLength(iu, _tubingSystem.MainTube, False, Nothing)
                If tubeLength < 0 AndAlso _tubingSystem.MainTube IsNot Nothing Then
                    tubeLength += _tubingSystem.MainTube.Length
                End If
                ' Only positive lengths can raise the maximum, so zero-length units never set it.
                If tubeLength > 0 AndAlso tubeLength >= maxLength Then
                    maxLength = tubeLength
                End If
            Next
            ' A maximum of 0 means no unit had a positive length, so the list is returned empty.
            ' Otherwise the second pass recomputes each length the same way and keeps exact
            ' Decimal matches.
            If maxLength > 0 Then
                For Each iu As IndoorUnit In _tubingSystem.IndoorUnits
                    Dim unitLength As Decimal = GetTopConnectedTubeLength(iu, _tubingSystem.MainTube, False, Nothing)
                    If unitLength < 0 AndAlso _tubingSystem.MainTube IsNot Nothing Then
                        unitLength += _tubingSystem.MainTube.Length
                    End If
                    If maxLength = unitLength Then
                        farthestUnits.Add(iu)
                    End If
                Next
            End If
        End If
        Return farthestUnits
    End Function

End Class
