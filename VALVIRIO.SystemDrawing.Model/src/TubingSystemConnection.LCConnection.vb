' Rebuilds the connection graph of a small split tubing system, with one outdoor unit, its tubes,
' its branches or one header joint, and up to four indoor units. It first clears every In/Out
' link, pipe size and branch or header master. It then reconnects the parts by matching tube end
' vertices against unit pins and fitting points, following the layout chosen by LcType. After
' wiring, one detail record is looked up from the outdoor and first indoor master keys to assign
' gas and liquid pipe sizes and branch or header masters. Tee placement is handed to SetLCTees or
' SetLCTeesDT, and the method ends with RefreshModelNumbers.
Imports Belnedex.DrawingObjects

Partial Public Class TubingSystemConnection

#Region " LC Functions "
    ''' <summary>
    ''' Recomputes every connection and size from the current shapes, so it can be called again
    ''' after any edit. Repeated calls don't pile up links, because all links are cleared before any
    ''' are added.
    ''' </summary>
    Private Sub RefreshConnectLC()
        ' These early exits run before any layer visibility is changed, so nothing needs restoring
        ' here. Only the first outdoor and first indoor unit are checked at this point; the other
        ' indoor units are checked in the clearing loop below.
        If _tubingSystem.OutdoorUnits.Count = 0 Then Exit Sub
        If _tubingSystem.IndoorUnits.Count = 0 Then Exit Sub
        ' Only this first outdoor unit is ever wired. Every case below matches tubes against its
        ' pin.
        Dim od As OutdoorUnit = _tubingSystem.OutdoorUnits.First()
        If od.Shape Is Nothing Then Exit Sub
        If od.Master Is Nothing Then Exit Sub
        Dim id As IndoorUnit = _tubingSystem.IndoorUnits.First()
        If id.Shape Is Nothing Then Exit Sub
        If id.Master(False) Is Nothing Then Exit Sub

        ' Each layer's visibility is saved before forcing it visible and is put back after
        ' RefreshModelNumbers, or before an early exit, by restoreLayers. Keep these four save and
        ' force pairs matched with its four restores.
        Dim activeFloorLayerVisible As Boolean = _tubingSystem.SdoPage.Layers(_tubingSystem.ConvertToActiveFloorLayerKey(1)).Visible
        _tubingSystem.SdoPage.Layers(_tubingSystem.ConvertToActiveFloorLayerKey(1)).Visible = True
        Dim pipeLayerVisible As Boolean = _tubingSystem.SdoPage.Layers(13).Visible
        _tubingSystem.SdoPage.Layers(13).Visible = True
        Dim branchLayerVisible As Boolean = _tubingSystem.SdoPage.Layers(_tubingSystem.ConvertToActiveFloorLayerKey(11)).Visible
        _tubingSystem.SdoPage.Layers(_tubingSystem.ConvertToActiveFloorLayerKey(11)).Visible = True
        Dim workingSurfaceLayerVisible As Boolean = _tubingSystem.SdoPage.Layers(100).Visible
        _tubingSystem.SdoPage.Layers(100).Visible = True
        ' The closure captures the four saved flags, so each exit path can restore the layers with
        ' one call.
        Dim restoreLayers As Action = Sub()
                                          _tubingSystem.SdoPage.Layers(_tubingSystem.ConvertToActiveFloorLayerKey(1)).Visible = activeFloorLayerVisible
                                          _tubingSystem.SdoPage.Layers(13).Visible = pipeLayerVisible
                                          _tubingSystem.SdoPage.Layers(_tubingSystem.ConvertToActiveFloorLayerKey(11)).Visible = branchLayerVisible
                                          _tubingSystem.SdoPage.Layers(100).Visible = workingSurfaceLayerVisible
                                      End Sub

        ' Set when any indoor unit, tube, branch or header joint has no shape. The loops keep
        ' clearing the remaining items even after it is set, so stale links are gone whichever way
        ' the method ends.
        Dim isDeleted As Boolean = False

        ' Links are only ever added below, never replaced, so clearing them here is what keeps a
        ' second call from doubling every connection. Only the first outdoor unit's OutItems are
        ' cleared.
        od.OutItems.Clear()
        For Each iEntry As IndoorUnit In _tubingSystem.IndoorUnits
            iEntry.InItems.Clear()
            If iEntry.Shape Is Nothing Then isDeleted = True
        Next
        For Each pEntry As Tube In _tubingSystem.Tubes
            pEntry.OutItems.Clear()
            pEntry.InItems.Clear()
            ' Pipe sizes are reset to Nothing. A tube that gets no size later in the method, for
            ' example when the detail lookup fails, stays unsized.
            pEntry.BasePipes.Gaz = Nothing
            pEntry.BasePipes.Liquid = Nothing
            If pEntry.Shape IsNot Nothing Then pEntry.Shape.LineColor = SpgDrawingConfig.RefrigerantTube_2way
            If pEntry.Shape Is Nothing Then isDeleted = True
        Next
        For Each bEntry As Branch In _tubingSystem.Branches
            bEntry.OutItems.Clear()
            bEntry.InItems.Clear()
            ' Branch masters and directions go back to their default. Only a successful detail
            ' lookup later sets a master again.
            bEntry.Master = Nothing
            bEntry.Direction = ManualBranchDirectionKeys.Tees_Top
            If bEntry.Shape Is Nothing Then isDeleted = True
        Next
        For Each hEntry As HeaderJoint In _tubingSystem.HeaderJoints
            hEntry.OutItems.Clear()
            hEntry.InItems.Clear()
            hEntry.Master = Nothing
            If hEntry.Shape Is Nothing Then isDeleted = True
        Next

        ' The method aborts with every link already cleared, so a system with a deleted part is
        ' left unconnected rather than half-connected.
        If isDeleted = True Then
            restoreLayers()
            Exit Sub
        End If

        ' Expected tube counts per layout: twin needs 3 (main plus two indoor), triple needs 4
        ' (main plus three indoor), double twin needs 7 (main, two branch tubes, four indoor).
        ' SplitSingle has no count check. For example, a twin with 4 tubes fails the check, so its
        ' branches are removed and the method exits with links cleared.
        Dim tmpCheck As Boolean = False
        Select Case _tubingSystem.LcType
            Case LCType.SplitTwin
                If _tubingSystem.Tubes.Count <> 3 Then tmpCheck = True
            Case LCType.SplitTriple
                If _tubingSystem.Tubes.Count <> 4 Then tmpCheck = True
            Case LCType.SplitDoubleTwin
                If _tubingSystem.Tubes.Count <> 7 Then tmpCheck = True
        End Select
        If tmpCheck = True Then
            RemoveAllBranches()
            restoreLayers()
            Exit Sub
        End If

        With Me._tubingSystem
            Select Case Me._tubingSystem.LcType
                ' Single layout: one tube runs straight from the outdoor pin to the first indoor
                ' pin, with no branch.
                Case LCType.SplitSingle
                    ' tubes
                    Dim pMainTube As Tube = Nothing
                    ' The first tube with either end on the outdoor pin becomes the main tube, and
                    ' the scan stops there. Later tubes are ignored. Every tube shape is assumed
                    ' to have at least one vertex, because the last index is Count - 1.
                    For Each tEntry As Tube In .Tubes
                        ' Main
                        Dim oVertex As SdoPoint = tEntry.Shape.Vertexes.Item(0)
                        Dim oVertexEnd As SdoPoint = tEntry.Shape.Vertexes.Item(tEntry.Shape.Vertexes.Count - 1)
                        If oVertex.Identical(od.Shape.Pin) = True OrElse _
                           oVertexEnd.Identical(od.Shape.Pin) = True Then
                            pMainTube = tEntry
                            Exit For
                        End If
                    Next
                    If pMainTube Is Nothing = False Then
                        pMainTube.IsMainTube = True
                        pMainTube.Type = TubeTypes._2Way
                        Me._tubingSystem.MainTube = pMainTube
                        od.OutItems.Add(pMainTube)
                        pMainTube.InItems.Add(od)

                        Dim oLocation As New SdoPoint
                        ' GetReversePoint writes the tube's other end into oLocation. The indoor
                        ' unit is linked only when that far end lies exactly on its pin; otherwise
                        ' the main tube is connected to the outdoor unit alone.
                        If pMainTube.GetReversePoint(od.Shape.Pin, oLocation) = True Then
                            If oLocation.Identical(id.Shape.Pin) = True Then
                                id.InItems.Add(pMainTube)
                                pMainTube.OutItems.Add(id)
                            End If
                        End If
                        ' Master
                        If id.Master(False).Key <> 0 Then
                            ' The record is chosen by the outdoor master key and the first indoor
                            ' unit's master key only. Other indoor units don't influence it.
                            Dim oItem As FixedDatas.LCDetailData = FixedDatas.GetLCDetailItem(Me._tubingSystem, od.Master.Key, id.Master(False).Key)
                            If oItem Is Nothing = False Then
                                pMainTube.BasePipes.Gaz = oItem.MainPipeGas
                                pMainTube.BasePipes.Liquid = oItem.MainPipeLiquid
                            End If
                        End If
                    End If
                Case LCType.SplitTwin
                    ' Exit Select skips all wiring and sizing for this layout, but the code after
                    ' End Select still runs, so model numbers are refreshed and layers restored.
                    If .IndoorUnits.Count <> 2 Then Exit Select
                    'indoor units
                    Dim id2 As IndoorUnit = .IndoorUnits.ItemAt(1)
                    'tubes
                    Dim p1 As Tube = Nothing
                    Dim pw As Tube = Nothing
                    Dim p2 As Tube = Nothing
                    'branches
                    Dim b As Branch = Nothing
                    ' A branch is used only when exactly one exists. With zero or several
                    ' branches, b is Nothing when it is passed to SetLCTees.
                    If .Branches.Count = 1 Then
                        b = .Branches.First()
                    End If
                    ' Each tube is tested against all three pins on its own and the scan does not
                    ' stop. If two tubes touch the same pin, the later one wins. One tube touching
                    ' both indoor pins becomes both pw and p2.
                    For Each tEntry As Tube In .Tubes
                        'Tube 1
                        Dim oVertex As SdoPoint = tEntry.Shape.Vertexes.Item(0)
                        Dim oVertexEnd As SdoPoint = tEntry.Shape.Vertexes.Item(tEntry.Shape.Vertexes.Count - 1)
                        If oVertex.Identical(od.Shape.Pin) = True OrElse _
                           oVertexEnd.Identical(od.Shape.Pin) = True Then
                            p1 = tEntry
                        End If
                        'Tube i1
                        If oVertex.Identical(id.Shape.Pin) = True OrElse _
                           oVertexEnd.Identical(id.Shape.Pin) = True Then
                            pw = tEntry
                        End If
                        'Tube i2
                        If oVertex.Identical(id2.Shape.Pin) = True OrElse _
                           oVertexEnd.Identical(id2.Shape.Pin) = True Then
                            p2 = tEntry
                        End If
                    Next

                    'tee definitions
                    If p1 Is Nothing = False Then
                        'Tube 1
                        p1.IsMainTube = True
                        p1.Type = TubeTypes._2Way
                        Me._tubingSystem.MainTube = p1
                        od.OutItems.Add(p1)
                        p1.InItems.Add(od)
                    End If
                    If pw Is Nothing = False Then
                        'Tube w
                        pw.IsMainTube = False
                        pw.Type = TubeTypes._2Way
                        pw.OutItems.Add(id)
                        id.InItems.Add(pw)
                    End If
                    If p2 Is Nothing = False Then
                        'Tube 2
                        p2.IsMainTube = False
                        p2.Type = TubeTypes._2Way
                        ' When one tube reaches both indoor pins (p2 Is pw), it is linked only to
                        ' the first indoor unit, so the second indoor unit gets no incoming tube.
                        If p2 Is pw = False Then
                            p2.OutItems.Add(id2)
                            id2.InItems.Add(p2)
                        End If
                    End If
                    ' Any of the three tubes and the branch may be Nothing here. Each tube is
                    ' passed together with the pin it was matched against.
                    SetLCTees(b, p1, od.Shape.Pin, pw, id.Shape.Pin, p2, id2.Shape.Pin)

                    If id.Master(False).Key <> 0 Then
                        Dim oItem As FixedDatas.LCDetailData = FixedDatas.GetLCDetailItem(Me._tubingSystem, od.Master.Key, id.Master(False).Key)
                        If oItem Is Nothing = False Then
                            If p1 Is Nothing = False Then
                                p1.BasePipes.Gaz = oItem.MainPipeGas
                                p1.BasePipes.Liquid = oItem.MainPipeLiquid
                            End If
                            If pw Is Nothing = False Then
                                pw.BasePipes.Gaz = oItem.IndoorPipeGas
                                pw.BasePipes.Liquid = oItem.IndoorPipeLiquid
                            End If
                            If p2 Is Nothing = False Then
                                p2.BasePipes.Gaz = oItem.IndoorPipeGas
                                p2.BasePipes.Liquid = oItem.IndoorPipeLiquid
                            End If
                            ' The branch master is set only when a branch exists and the record
                            ' has a first-branch entry; otherwise it keeps the Nothing set during
                            ' the reset.
                            If b Is Nothing = False AndAlso oItem.FirstBranch() Is Nothing = False Then
                                b.Master = oItem.FirstBranch()
                            End If
                        End If
                    End If
                Case LCType.SplitTriple
                    ' Triple layout: exactly three indoor units fed through one header joint. Any
                    ' other count of either skips this layout.
                    If .IndoorUnits.Count <> 3 Then Exit Select
                    If .HeaderJoints.Count <> 1 Then Exit Select
                    'indoor units
                    Dim id2 As IndoorUnit = .IndoorUnits.ItemAt(1)
                    Dim id3 As IndoorUnit = .IndoorUnits.ItemAt(2)
                    'tubes
                    Dim p1 As Tube = Nothing
                    Dim pw As Tube = Nothing
                    Dim p2 As Tube = Nothing
                    Dim p3 As Tube = Nothing
                    'headers
                    Dim h As HeaderJoint = .HeaderJoints.First()
                    For Each tEntry As Tube In .Tubes
                        'Tube 1
                        Dim oVertex As SdoPoint = tEntry.Shape.Vertexes.Item(0)
                        Dim oVertexEnd As SdoPoint = tEntry.Shape.Vertexes.Item(tEntry.Shape.Vertexes.Count - 1)
                        If oVertex.Identical(od.Shape.Pin) = True OrElse _
                           oVertexEnd.Identical(od.Shape.Pin) = True Then
                            p1 = tEntry
                        End If
                        'Tube w
                        If oVertex.Identical(id.Shape.Pin) = True OrElse _
                           oVertexEnd.Identical(id.Shape.Pin) = True Then
                            pw = tEntry
                        End If
                        'Tube 2
                        If oVertex.Identical(id2.Shape.Pin) = True OrElse _
                           oVertexEnd.Identical(id2.Shape.Pin) = True Then
                            p2 = tEntry
                        End If
                        'Tube 3
                        If oVertex.Identical(id3.Shape.Pin) = True OrElse _
                           oVertexEnd.Identical(id3.Shape.Pin) = True Then
                            p3 = tEntry
                        End If
                    Next
                    'tee definitions
                    If IsIncludeNothing(p1, pw, p2, p3) Then Exit Select

                    If p1 Is Nothing = False Then
                        od.OutItems.Add(p1)
                        p1.InItems.Add(od)
                        Dim oLocation As New SdoPoint
                        ' The main tube enters the header only if its far end lies on function
                        ' point 0 or 1 of the header shape. Otherwise it is linked to the outdoor
                        ' unit alone.
                        If p1.GetReversePoint(od.Shape.Pin, oLocation) = True Then
                            If oLocation.Identical(h.Shape.FunctionPoints(0).Location) = True OrElse _
                                        oLocation.Identical(h.Shape.FunctionPoints(1).Location) = True Then
                                p1.OutItems.Add(h)
                                h.InItems.Add(p1)
                            End If
                        End If
                        p1.IsMainTube = True
                        p1.Type = TubeTypes._2Way
                        Me._tubingSystem.MainTube = p1
                    End If
                    If pw Is Nothing = False Then
                        Dim oLocation As New SdoPoint
                        If pw.GetReversePoint(id.Shape.Pin, oLocation) = True Then
                            ' The far end of each indoor tube is compared with the header function
                            ' points from out1 up to key 4. Exit For links the tube at the first
                            ' matching point only, so it can't be added to the header twice.
                            For oEnumFunc As HeaderJointFunctionPointKeys = HeaderJointFunctionPointKeys.out1 To CType(4, HeaderJointFunctionPointKeys)
                                If oLocation.Identical(h.Shape.FunctionPoints(oEnumFunc).Location) Then
                                    h.OutItems.Add(pw)
                                    pw.InItems.Add(h)
                                    Exit For
                                End If
                            Next
                        End If
                        ' The indoor link is made whether or not the header match succeeded,
                        ' because the tube was found by touching this unit's pin.
                        pw.OutItems.Add(id)
                        id.InItems.Add(pw)
                        pw.IsMainTube = False
                        pw.Type = TubeTypes._2Way
                    End If
                    If p2 Is Nothing = False Then
                        Dim oLocation As New SdoPoint
                        If p2.GetReversePoint(id2.Shape.Pin, oLocation) = True Then
                            For oEnumFunc As HeaderJointFunctionPointKeys = HeaderJointFunctionPointKeys.out1 To CType(4, HeaderJointFunctionPointKeys)
                                If oLocation.Identical(h.Shape.FunctionPoints(oEnumFunc).Location) Then
                                    h.OutItems.Add(p2)
                                    p2.InItems.Add(h)
                                    Exit For
                                End If
                            Next
                        End If
                        p2.OutItems.Add(id2)
                        id2.InItems.Add(p2)
                        p2.IsMainTube = False
                        p2.Type = TubeTypes._2Way
                    End If
                    If p3 Is Nothing = False Then
                        Dim oLocation As New SdoPoint
                        If p3.GetReversePoint(id3.Shape.Pin, oLocation) = True Then
                            For oEnumFunc As HeaderJointFunctionPointKeys = HeaderJointFunctionPointKeys.out1 To CType(4, HeaderJointFunctionPointKeys)
                                If oLocation.Identical(h.Shape.FunctionPoints(oEnumFunc).Location) = True Then
                                    h.OutItems.Add(p3)
                                    p3.InItems.Add(h)
                                    Exit For
                                End If
                            Next
                        End If
                        p3.OutItems.Add(id3)
                        id3.InItems.Add(p3)
                        p3.IsMainTube = False
                        p3.Type = TubeTypes._2Way
                    End If

                    ' Sizing follows the twin case. The only difference is that the header gets
                    ' the triple-header master instead of a branch master.
                    If id.Master(False).Key <> 0 Then
                        Dim oItem As FixedDatas.LCDetailData = FixedDatas.GetLCDetailItem(Me._tubingSystem, od.Master.Key, id.Master(False).Key)
                        If oItem Is Nothing = False Then
                            If p1 Is Nothing = False Then
                                p1.BasePipes.Gaz = oItem.MainPipeGas
                                p1.BasePipes.Liquid = oItem.MainPipeLiquid
                            End If
                            If pw Is Nothing = False Then
                                pw.BasePipes.Gaz = oItem.IndoorPipeGas
                                pw.BasePipes.Liquid = oItem.IndoorPipeLiquid
                            End If
                            If p2 Is Nothing = False Then
                                p2.BasePipes.Gaz = oItem.IndoorPipeGas
                                p2.BasePipes.Liquid = oItem.IndoorPipeLiquid
                            End If
                            If p3 Is Nothing = False Then
                                p3.BasePipes.Gaz = oItem.IndoorPipeGas
                                p3.BasePipes.Liquid = oItem.IndoorPipeLiquid
                            End If
                            If oItem.TripleHeader() Is Nothing = False Then
                                h.Master = oItem.TripleHeader()
                            End If
                        End If
                    End If
                Case LCType.SplitDoubleTwin
                    ' Double twin: a main tube to a first branch, two branch tubes to two
                    ' second-tier branches, and four indoor tubes. Only the indoor unit count is
                    ' checked here.
                    If .IndoorUnits.Count <> 4 Then Exit Select
                    'indoor units
                    Dim id2 As IndoorUnit = .IndoorUnits.ItemAt(1)
                    Dim id3 As IndoorUnit = .IndoorUnits.ItemAt(2)
                    Dim id4 As IndoorUnit = .IndoorUnits.ItemAt(3)
                    'tubes
                    Dim p1 As Tube = Nothing
                    Dim p2 As Tube = Nothing
                    Dim pw1 As Tube = Nothing
                    Dim pw3 As Tube = Nothing
                    Dim p3 As Tube = Nothing
                    'tube ends
                    Dim oqd As New Dictionary(Of WTwinTubePos, SdoPoint)
                    For Each tEntry As Tube In .Tubes
                        With tEntry
                            Dim oVertex As SdoPoint = tEntry.Shape.Vertexes.Item(0)
                            Dim oVertexEnd As SdoPoint = tEntry.Shape.Vertexes.Item(tEntry.Shape.Vertexes.Count - 1)
                            'Tube 1
                            If oVertex.Identical(od.Shape.Pin) = True OrElse _
                               oVertexEnd.Identical(od.Shape.Pin) = True Then
                                ' In this case links are added during the scan itself. If two
                                ' tubes touch the same pin, both get linked, while the variable
                                ' and the dictionary entry keep only the later one.
                                p1 = tEntry
                                od.OutItems.Add(p1)
                                p1.InItems.Add(od)
                                p1.IsMainTube = True
                                Me._tubingSystem.MainTube = p1
                                ' Stores the end away from the pin. Example: vertices (0,0)…(5,0)
                                ' with the outdoor pin at (0,0) store (5,0); reversed vertices
                                ' store (5,0) as well.
                                oqd(WTwinTubePos.Oud) = If(oVertex.Identical(od.Shape.Pin) = True, oVertexEnd, oVertex)
                            End If
                            'Tube 2
                            If oVertex.Identical(id.Shape.Pin) = True OrElse _
                               oVertexEnd.Identical(id.Shape.Pin) = True Then
                                p2 = tEntry
                                p2.OutItems.Add(id)
                                id.InItems.Add(p2)
                                p2.IsMainTube = False
                                oqd(WTwinTubePos.Iud1) = If(oVertex.Identical(id.Shape.Pin) = True, oVertexEnd, oVertex)
                            End If
                            'Tube 3
                            If oVertex.Identical(id2.Shape.Pin) = True OrElse _
                               oVertexEnd.Identical(id2.Shape.Pin) = True Then
                                pw1 = tEntry
                                pw1.OutItems.Add(id2)
                                id2.InItems.Add(pw1)
                                pw1.IsMainTube = False
                                oqd(WTwinTubePos.Iud2) = If(oVertex.Identical(id2.Shape.Pin) = True, oVertexEnd, oVertex)
                            End If
                            'Tube 4
                            If oVertex.Identical(id3.Shape.Pin) = True OrElse _
                               oVertexEnd.Identical(id3.Shape.Pin) = True Then
                                pw3 = tEntry
                                pw3.OutItems.Add(id3)
                                id3.InItems.Add(pw3)
                                pw3.IsMainTube = False
                                oqd(WTwinTubePos.Iud3) = If(oVertex.Identical(id3.Shape.Pin) = True, oVertexEnd, oVertex)
                            End If
                            'Tube 5
                            If oVertex.Identical(id4.Shape.Pin) = True OrElse _
                               oVertexEnd.Identical(id4.Shape.Pin) = True Then
                                p3 = tEntry
                                p3.OutItems.Add(id4)
                                id4.InItems.Add(p3)
                                p3.IsMainTube = False
                                oqd(WTwinTubePos.Iud4) = If(oVertex.Identical(id4.Shape.Pin) = True, oVertexEnd, oVertex)
                            End If
                            'type
                            .Type = TubeTypes._2Way
                        End With
                    Next
                    'branches
                    Dim b1 As Branch = Nothing
                    Dim b2 As Branch = Nothing
                    Dim b3 As Branch = Nothing
                    ' Branches are assigned by position in the collection. Index 0 is the
                    ' first-tier branch; indexes 1 and 2 are paired with the first and second
                    ' branch tube.
                    If Me._tubingSystem.Branches.Count > 0 Then
                        b1 = Me._tubingSystem.Branches.ItemAt(0)
                    End If
                    If Me._tubingSystem.Branches.Count > 1 Then
                        b2 = Me._tubingSystem.Branches.ItemAt(1)
                    End If
                    If Me._tubingSystem.Branches.Count > 2 Then
                        b3 = Me._tubingSystem.Branches.ItemAt(2)
                    End If
                    'tee definitions
                    Dim oAdditionItems As New List(Of Tube)
                    ' Without a main tube, the first branch is deleted from both the page and the
                    ' collection. oAdditionItems then stays empty, so the two second-tier branches
                    ' are deleted below as well.
                    If p1 Is Nothing Then
                        If b1 Is Nothing = False Then
                            Me._tubingSystem.SdoPage.Shapes.Remove(b1.Shape, True)
                            Me._tubingSystem.Branches.Remove(b1)
                        End If
                    Else
                        'branch/main
                        For Each pEntry As Tube In Me._tubingSystem.Tubes
                            ' A branch tube is any other tube with a vertex equal to the main
                            ' tube's far end. The Oud entry is always present here because p1 was
                            ' set at the same time as that entry. The Contains check keeps each
                            ' tube in the list once.
                            If pEntry Is p1 = False AndAlso pEntry.Shape.Vertexes.Contains(oqd.Item(WTwinTubePos.Oud), True) = True Then
                                If oAdditionItems.Contains(pEntry) = False Then
                                    oAdditionItems.Add(pEntry)
                                End If
                            End If
                        Next
                        ' The first-tier tee is placed at the main tube's far end, joining the
                        ' main tube to the branch tubes found above.
                        SetLCTeesDT(b1, p1, oAdditionItems, oqd.Item(WTwinTubePos.Oud))
                    End If
                    ' With no branch tubes, there is nothing for the second-tier branches to join,
                    ' so they are removed from the page and the collection.
                    If oAdditionItems.Count = 0 Then
                        If b2 Is Nothing = False Then
                            Me._tubingSystem.SdoPage.Shapes.Remove(b2.Shape, True)
                            Me._tubingSystem.Branches.Remove(b2)
                        End If
                        If b3 Is Nothing = False Then
                            Me._tubingSystem.SdoPage.Shapes.Remove(b3.Shape, True)
                            Me._tubingSystem.Branches.Remove(b3)
                        End If
                    Else
                        If oAdditionItems.Count > 0 Then
                            Dim l As New SdoPoint
                            ' l receives the far end of the first branch tube, which is where its
                            ' second-tier tee sits.
                            If oAdditionItems(0).GetReversePoint(oqd.Item(WTwinTubePos.Oud), l) = True Then
                                Dim oCollect As New List(Of Tube)
                                'branch/indoor
                                For Each tEntry As KeyValuePair(Of WTwinTubePos, SdoPoint) In oqd
                                    ' Indoor tubes whose stored far end equals l meet at this tee.
                                    ' Example: if the Iud1 and Iud2 ends both equal l, oCollect
                                    ' becomes {p2, pw1}. The Oud entry has no Case, so the main
                                    ' tube is never collected.
                                    If tEntry.Value.Identical(l) = True Then
                                        With tEntry
                                            Select Case .Key
                                                Case WTwinTubePos.Iud1 : oCollect.Add(p2)
                                                Case WTwinTubePos.Iud2 : oCollect.Add(pw1)
                                                Case WTwinTubePos.Iud3 : oCollect.Add(pw3)
                                                Case WTwinTubePos.Iud4 : oCollect.Add(p3)
                                            End Select
                                        End With
                                    End If
                                Next
                                ' b2 is paired with the first branch tube found while scanning
                                ' Tubes, so this pairing follows the order of the Tubes
                                ' collection. b2 may be Nothing.
                                SetLCTeesDT(b2, oAdditionItems(0), oCollect, l)
                            End If
                        End If
                        If oAdditionItems.Count > 1 Then
                            Dim lb As New SdoPoint
                            ' Same grouping as above for the second branch tube, using its own far
                            ' end lb, with the result going to b3.
                            If oAdditionItems(1).GetReversePoint(oqd.Item(WTwinTubePos.Oud), lb) = True Then
                                Dim oCollect As New List(Of Tube)
                                'branch/indoor
                                For Each tEntry As KeyValuePair(Of WTwinTubePos, SdoPoint) In oqd
                                    If tEntry.Value.Identical(lb) = True Then
                                        With tEntry
                                            Select Case .Key
                                                Case WTwinTubePos.Iud1 : oCollect.Add(p2)
                                                Case WTwinTubePos.Iud2 : oCollect.Add(pw1)
                                                Case WTwinTubePos.Iud3 : oCollect.Add(pw3)
                                                Case WTwinTubePos.Iud4 : oCollect.Add(p3)
                                            End Select
                                        End With
                                    End If
                                Next
                                SetLCTeesDT(b3, oAdditionItems(1), oCollect, lb)
                            End If
                        End If
                    End If
                    'Master definitions
                    If id.Master(False).Key <> 0 Then
                        Dim oItem As FixedDatas.LCDetailData = FixedDatas.GetLCDetailItem(Me._tubingSystem, od.Master.Key, id.Master(False).Key)
                        If oItem Is Nothing = False Then
                            If p1 Is Nothing = False Then
                                p1.BasePipes.Gaz = oItem.MainPipeGas
                                p1.BasePipes.Liquid = oItem.MainPipeLiquid
                            End If
                            If p2 Is Nothing = False Then
                                p2.BasePipes.Gaz = oItem.IndoorPipeGas
                                p2.BasePipes.Liquid = oItem.IndoorPipeLiquid
                            End If
                            If pw1 Is Nothing = False Then
                                pw1.BasePipes.Gaz = oItem.IndoorPipeGas
                                pw1.BasePipes.Liquid = oItem.IndoorPipeLiquid
                            End If
                            If pw3 Is Nothing = False Then
                                pw3.BasePipes.Gaz = oItem.IndoorPipeGas
                                pw3.BasePipes.Liquid = oItem.IndoorPipeLiquid
                            End If
                            If p3 Is Nothing = False Then
                                p3.BasePipes.Gaz = oItem.IndoorPipeGas
                                p3.BasePipes.Liquid = oItem.IndoorPipeLiquid
                            End If
                            ' Branch tubes get the branch pipe sizes, which are separate from the
                            ' main and indoor sizes.
                            For Each tEntry As Tube In oAdditionItems
                                tEntry.BasePipes.Gaz = oItem.BranchPipeGas
                                tEntry.BasePipes.Liquid = oItem.BranchPipeLiquid
                            Next
                            ' In the custom path the double-twin masters are assigned even when
                            ' the record returns Nothing for them, and both second-tier branches
                            ' share DTwin2ndBranch.
                            If Me._tubingSystem.IsCustom = True Then
                                If b1 Is Nothing = False Then
                                    b1.Master = oItem.DTwin1stBranch()
                                End If
                                If b2 Is Nothing = False Then
                                    b2.Master = oItem.DTwin2ndBranch()
                                End If
                                If b3 Is Nothing = False Then
                                    b3.Master = oItem.DTwin2ndBranch()
                                End If
                            Else
                                ' In the standard path each second-tier branch gets FirstBranch
                                ' and is overwritten by SecondBranch when the record has one, so
                                ' it always falls back to the first-branch master.
                                If b1 Is Nothing = False Then
                                    b1.Master = oItem.FirstBranch()
                                End If
                                If b2 Is Nothing = False Then
                                    b2.Master = oItem.FirstBranch()
                                    If oItem.SecondBranch() Is Nothing = False Then
                                        b2.Master = oItem.SecondBranch()
                                    End If
                                End If
                                If b3 Is Nothing = False Then
                                    b3.Master = oItem.FirstBranch()
                                    If oItem.SecondBranch() Is Nothing = False Then
                                        b3.Master = oItem.SecondBranch()
                                    End If
                                End If
                            End If
                        End If
                    End If
            End Select
            ' This runs for every LcType, including layouts left through Exit Select, while the
            ' four layers are still forced visible.
            Me._tubingSystem.RefreshModelNumbers()

            ' This is the final restore on the normal path; the two earlier exits call it
            ' themselves.
            restoreLayers()
        End With
    End Sub
#End Region

End Class
