' Rebuilds the connection links between the items of a tubing system on one page, and removes
' items it treats as duplicates. RefreshConnectionsNonFloor walks the indoor units, end caps and
' main outdoor unit. It wires each item's InItems and OutItems to the tubes whose ends meet its
' pins, then marks the main tube and passes it to TubeUnderConnect and RefreshTubeType.
' FSDuplicateErrHandling and RemoveAllBranches delete flow selectors or branches and record each
' deletion in the page's newest undo buffer, falling back to the active one. GetNextVertexesPoint
' gives the vertex next to a tube end.
Imports System.Drawing
Imports Belnedex.ExBook.EC
Imports Belnedex.DrawingObjects
Imports Belnedex.CadDrawing.Commands.GraphicsCommands
Imports Belnedex.CadDrawing
Imports Belnedex.Win.Drawing
Imports Belnedex.DrawingObjects.Interfaces
Imports Belnedex.CadDrawing.TimeDrawing
Imports System.Windows.Forms

Partial Public Class TubingSystemConnection

#Region "Members"

#End Region

    ''' <summary>
    ''' 將Duplicate的Flow Selector刪掉
    ''' </summary>
    Private Function FSDuplicateErrHandling() As Boolean
        ' Collects, without repeats, every flow selector found downstream of another selector's
        ' out item; these are the ones deleted below.
        Dim duplicateFS As New List(Of FlowSelector)
        With _tubingSystem
            Dim page As SdoPage = _tubingSystem.SdoPage
            ' With no flow selectors nothing can be duplicated, so False is returned and the undo
            ' buffer is left untouched.
            If .FlowSelectors.Count = 0 Then
                Return False
            End If
            Dim query = From fsRow In .FlowSelectors
                        Where fsRow.OutItems.Count > 0
            For Each rowFlowSelector As FlowSelector In query
                For Each obj In rowFlowSelector.OutItems
                    ' Tubes already flagged with a loop connection error are not traced, so
                    ' selectors reached only through them are never marked.
                    If TypeOf obj Is Tube AndAlso CType(obj, Tube).LoopConnectionError = True Then
                        Continue For
                    End If
                    Dim downerList As List(Of FlowSelector) =
                        .Connection.FindDownerFSList(obj, Nothing)
                    If downerList IsNot Nothing AndAlso downerList.Any Then
                        ' If the search from this out item leads back to the selector itself, none
                        ' of the found selectors is marked; the removal only changes the local
                        ' list. Otherwise every selector found is queued: for example, selector A
                        ' whose out tube reaches B and C queues B and C.
                        If downerList.Contains(rowFlowSelector) = True Then
                            downerList.Remove(rowFlowSelector)
                        Else
                            For Each targetFlowSelector In downerList
                                If duplicateFS.Contains(targetFlowSelector) = False Then
                                    duplicateFS.Add(targetFlowSelector)
                                End If
                            Next
                        End If
                    End If
                Next
            Next
            If duplicateFS.Any = False Then
                Return False
            End If

            ' Deletions go into the newest undo buffer; ActiveItem is used only when the
            ' collection is empty, and it may be Nothing, which the loop below checks.
            Dim undoBuf As SdoUndoBuffer = Nothing
            If page.UndoBuffers.Any Then
                undoBuf = page.UndoBuffers.Last()
            Else
                undoBuf = page.UndoBuffers.ActiveItem
            End If

            Dim iCount As Integer = 0
            For Each fs As FlowSelector In duplicateFS
                Dim fsKey = fs.Key
                Dim fsShape = fs.Shape
                Dim fsShapeKey = fsShape.Key
                If undoBuf IsNot Nothing Then
                    ' If the buffer already holds a Delete entry for this shape, that entry is
                    ' dropped instead of adding a second one; otherwise a Delete entry is added.
                    Dim delActItem = (From bufItem In undoBuf
                    Where bufItem.Action = SdoUndoActionTypes.Delete AndAlso
                              bufItem.ShapeKey = fsShapeKey).FirstOrDefault()
                    If delActItem IsNot Nothing Then
                        undoBuf.Remove(delActItem)
                    Else
                        undoBuf.AddShape(SdoUndoActionTypes.Delete, fsShapeKey, False, False)
                    End If
                End If
                ' Removes the selector, together with whatever RemoveRelevantAll treats as related
                ' to it, from the system.
                .FlowSelectors.RemoveRelevantAll(fs)
                iCount += 1
            Next

            ' Reaching here the list is non-empty, so the count equals the number of selectors
            ' removed.
            If iCount > 0 Then
                Return True
            Else
                Return False
            End If
        End With

    End Function

    Private Function RemoveAllBranches()
        ' Keys are copied first so that Branches is not changed while it is being enumerated.
        Dim keyList As List(Of Integer) = New List(Of Integer)
        For Each br In _tubingsystem.Branches
            keyList.Add(br.Key)
        Next

        ' The removals are recorded in the newest undo buffer, as in FSDuplicateErrHandling.
        Dim page As SdoPage = _tubingsystem.SdoPage
        Dim undoBuf As SdoUndoBuffer = Nothing
        If page.UndoBuffers.Any Then
            undoBuf = page.UndoBuffers.Last()
        Else
            undoBuf = page.UndoBuffers.ActiveItem
        End If

        For Each key In keyList
            ' Each branch's shape is recorded for undo before it leaves the page, then the branch
            ' itself is removed by key.
            Dim br = _tubingsystem.Branches.Item(key)
            Dim delShape = br.Shape
            If undoBuf IsNot Nothing Then undoBuf.AddShape(SdoUndoActionTypes.Delete, delShape.Key, True)
            _tubingsystem.SdoPage.Shapes.Remove(delShape, True)
            _tubingsystem.Branches.Remove(key)
        Next

        Return True
    End Function

    Private Function IsIncludeNothing(ByVal ParamArray objArgs() As Object) As Integer
        Dim boolTemp As Boolean = False
        ' Stops at the first Nothing argument; an empty argument list yields False.
        For Each obj In objArgs
            If obj Is Nothing Then
                boolTemp = True
                Exit For
            End If
        Next

        Return boolTemp
    End Function

    Public Function GetNextVertexesPoint(ByVal tb As Tube, ByVal pt As SdoPoint) As SdoPoint
        ' If pt is the tube's first vertex the second vertex is returned; in every other case it
        ' is the second-to-last one, e.g. index 2 of a four-vertex tube, so pt is expected at one
        ' end.
        If tb.Shape.Vertexes.Item(0).Identical(pt) Then
            Return tb.Shape.Vertexes.Item(1)
        Else
            Return tb.Shape.Vertexes.Item(tb.Shape.Vertexes.Count - 2)
        End If
    End Function

    ''' <summary>
    ''' This method is coded to drawing IU Branches to OU
    ''' </summary>
    Private Function RefreshConnectionsNonFloor() As Boolean
        Dim mainTubeChanged As Boolean = False
        Dim pointTube As Dictionary(Of SdoPoint, Tube) = New Dictionary(Of SdoPoint, Tube)
        ' The visibility of these four layers is saved and each is forced visible for the work
        ' below. The Finally block restores the saved values whether the method returns normally,
        ' returns early or throws.
        Dim lyrMix = _tubingSystem.SdoPage.Layers(_tubingSystem.ConvertToActiveFloorLayerKey(ReservedLayerKeys.RefrigerantTubing)).Visible
        _tubingSystem.SdoPage.Layers(_tubingSystem.ConvertToActiveFloorLayerKey(ReservedLayerKeys.RefrigerantTubing)).Visible = True
        Dim lyrMainMidMix = _tubingSystem.SdoPage.Layers(ReservedLayerKeys.AutoConnectionsRefrigerant).Visible
        _tubingSystem.SdoPage.Layers(ReservedLayerKeys.AutoConnectionsRefrigerant).Visible = True
        Dim lyrOUFP = _tubingSystem.SdoPage.Layers(_tubingSystem.ConvertToActiveFloorLayerKey(ReservedLayerKeys.Accessories)).Visible
        _tubingSystem.SdoPage.Layers(_tubingSystem.ConvertToActiveFloorLayerKey(ReservedLayerKeys.Accessories)).Visible = True
        Dim lyrOUMix = _tubingSystem.SdoPage.Layers(ReservedLayerKeys.OutdoorUnit).Visible
        _tubingSystem.SdoPage.Layers(ReservedLayerKeys.OutdoorUnit).Visible = True
        Try

            ' Only indoor units on the active floor's unit layer are linked. Each gets the first
            ' refrigerant-tubing tube touching its pin as its sole in item, and that tube gets the
            ' unit as its sole out item. SetDesignPipeLength runs for each such unit, whether or
            ' not a tube was found.
            For Each indoor As IndoorUnit In _tubingSystem.IndoorUnits.GetIndoorUnits()
                If indoor.Shape IsNot Nothing AndAlso indoor.Shape.LayerKey = _tubingSystem.ConvertToActiveFloorLayerKey(ReservedLayerKeys.Unit) Then
                    For Each tb In _tubingSystem.Tubes
                        If tb.CheckConnection(indoor.Shape.Pin) AndAlso tb.Shape.LayerKey = _tubingSystem.ConvertToActiveFloorLayerKey(ReservedLayerKeys.RefrigerantTubing) Then
                            indoor.InItems.Clear()
                            indoor.InItems.Add(tb)
                            If _tubingSystem.IsIMS Then
                                tb.IMS_Positon = CType(indoor.Key, GlobalModule.UnitIndex)
                            End If
                            tb.OutItems.Clear()
                            tb.OutItems.Add(indoor)
                            'Change Tube Position IMS NO. by index

                            Exit For
                        End If
                    Next
                    'This method is writed for refreash Deischarge Pipe status.
                    'For IMS calculator
                    SetDesignPipeLength(indoor)
                End If
            Next
            ' End caps owned by a tube take the first tube touching their pin, on any layer. Those
            ' owned by a header joint take the first joint with a function point at the pin, and
            ' that joint's out items are appended to rather than cleared.
            For Each endCapItem As EndCap In _tubingSystem.EndCaps
                If endCapItem.OwnerTube IsNot Nothing Then
                    For Each tb In _tubingSystem.Tubes
                        If tb.CheckConnection(endCapItem.Shape.Pin) Then
                            endCapItem.InItems.Clear()
                            endCapItem.InItems.Add(tb)
                            tb.OutItems.Clear()
                            tb.OutItems.Add(endCapItem)
                            Exit For
                        End If
                    Next
                ElseIf endCapItem.OwnerHeaderJoint IsNot Nothing Then
                    Dim chk As Boolean = False
                    For Each joint As HeaderJoint In _tubingSystem.HeaderJoints
                        For Each funcPoint In joint.Shape.FunctionPoints
                            If funcPoint.Location.Identical(endCapItem.Shape.Pin) Then
                                endCapItem.InItems.Clear()
                                endCapItem.InItems.Add(joint)
                                joint.OutItems.Add(endCapItem)
                                chk = True
                                Exit For
                            End If
                        Next
                        If chk = True Then
                            Exit For
                        End If
                    Next
                End If
            Next
            Dim mainTube As Tube = Nothing
            Dim MainOutdoorUnitShape As SdoShape = Nothing
            With _tubingSystem
                ' The main outdoor unit shape is the first tagged OutdoorUnit on the active unit
                ' layer whose key matches the typical unit when SetOutdoorUnit is set, or the
                ' first outdoor unit otherwise. If none matches, no outdoor links are changed.
                For Each shape As SdoShape In .SdoPage.Shapes

                    If shape.LayerKey = _tubingSystem.ConvertToActiveFloorLayerKey(ReservedLayerKeys.Unit) AndAlso Not shape.Tag Is Nothing AndAlso TypeOf shape.Tag Is OutdoorUnit Then
                        If Not _tubingSystem.SetOutdoorUnit Is Nothing Then
                            If CType(shape.Tag, OutdoorUnit).Key = _tubingSystem.OutdoorUnits.Typical.Key Then
                                MainOutdoorUnitShape = shape
                                Exit For
                            End If
                        Else
                            If CType(shape.Tag, OutdoorUnit).Key = _tubingSystem.OutdoorUnits.ItemAt(0).Key Then
                                MainOutdoorUnitShape = shape
                                Exit For
                            End If
                        End If
                    End If

                Next
                Dim reversePoint As New SdoPoint(0, 0)
                If Not MainOutdoorUnitShape Is Nothing Then
                    'RemarkIMS14
                    If _tubingSystem.Product = GlobalModule.ProductEnum.MultiSplit Then
                        ' Multi-split systems link every refrigerant tube that ends on one of the
                        ' outdoor unit's function points and store the tube on that point's Tag.
                        ' They then return at once, skipping the main-tube and 3-way steps.
                        MainOutdoorUnitShape.Tag.OutItems.clear
                        For Each fp In MainOutdoorUnitShape.FunctionPoints
                            fp.Tag = Nothing
                        Next
                        For Each tb In _tubingSystem.Tubes
                            ' Every tube is first reset to the OU position; only a tube matching a
                            ' function point may get a unit index, and only when IsIMS.
                            tb.IMS_Positon = GlobalModule.UnitIndex.OU
                            Dim unitKey As GlobalModule.UnitIndex = GlobalModule.UnitIndex.IU1
                            For Each fp In MainOutdoorUnitShape.FunctionPoints
                                If tb.GetReversePoint(fp.Location, reversePoint) Then
                                    If tb.Shape.LayerKey = _tubingSystem.ConvertToActiveFloorLayerKey(ReservedLayerKeys.RefrigerantTubing) Then
                                        MainOutdoorUnitShape.Tag.OutItems.Add(tb)
                                        tb.InItems.Clear()
                                        tb.InItems.Add(MainOutdoorUnitShape.Tag)
                                        fp.Tag = tb
                                        If _tubingSystem.IsIMS Then
                                            tb.IMS_Positon = unitKey
                                        End If
                                        Exit For
                                    End If
                                End If
                                ' The index advances once per function point tried, so a tube on
                                ' the third function point gets the value two past IU1.
                                unitKey = CType(unitKey + 1, GlobalModule.UnitIndex)
                            Next
                        Next
                        Return mainTubeChanged
                        'End RemarkIMS14
                    Else
                        ' Otherwise the first refrigerant-tubing tube with one end on the outdoor
                        ' pin becomes the main tube, and GetReversePoint leaves its far end in
                        ' reversePoint for TubeUnderConnect.
                        For Each tb In _tubingSystem.Tubes
                            If tb.GetReversePoint(MainOutdoorUnitShape.Pin, reversePoint) Then
                                If tb.Shape.LayerKey = _tubingSystem.ConvertToActiveFloorLayerKey(ReservedLayerKeys.RefrigerantTubing) Then
                                    mainTube = tb
                                    Exit For
                                End If
                            End If
                        Next
                    End If
                    ' FP refresh after move blocker so can't be check first FP.
                    'So change to oringinal solution
                    If mainTube IsNot Nothing Then
                        mainTube.IsMainTube = True
                        ' mainTubeChanged is raised only when the system's main tube is a
                        ' different object from before.
                        If Not .MainTube Is mainTube Then
                            .MainTube = mainTube
                            mainTubeChanged = True
                        End If
                        'Recalc HI Line length
                        TubeUnderConnect(mainTube, reversePoint, Nothing)

                        ' With SetOutdoorUnit set, the main tube hangs off the tee branch from
                        ' GetMainPipeConnectTees, if there is one; otherwise it hangs directly off
                        ' the first outdoor unit.
                        If Not _tubingSystem.SetOutdoorUnit Is Nothing Then
                            Dim TEES As Branch = GetMainPipeConnectTees()
                            If Not TEES Is Nothing Then
                                mainTube.InItems.Clear()
                                mainTube.InItems.Add(TEES)
                                TEES.OutItems.Clear()
                                TEES.OutItems.Add(mainTube)
                            End If
                        Else
                            mainTube.InItems.Clear()
                            mainTube.InItems.Add(_tubingSystem.OutdoorUnits.ItemAt(0))
                            _tubingSystem.OutdoorUnits.First.OutItems.Clear()
                            _tubingSystem.OutdoorUnits.First.OutItems.Add(mainTube)
                        End If

                        ' A main tube without exactly one out item makes the system clear its
                        ' connection items, and the result reports a change.
                        If mainTube.OutItems.Count <> 1 Then
                            _tubingSystem.ConnectItemsClear()
                            mainTubeChanged = True
                        End If
                    Else
                        ' With no main tube, the old outgoing links of the tee branch or of the
                        ' first outdoor unit are cleared.
                        If Not _tubingSystem.SetOutdoorUnit Is Nothing Then
                            Dim TEES As Branch = GetMainPipeConnectTees()
                            If Not TEES Is Nothing Then
                                TEES.OutItems.Clear()
                            End If
                        Else
                            _tubingSystem.OutdoorUnits.First.OutItems.Clear()
                        End If
                    End If
                    ' For 3-way divisions the loop checker list is reset before RefreshTubeType
                    ' starts from the main tube.
                    If _tubingSystem.SystemDivision.Is3way Then
                        _loopCheckerRefreshTubeType = New List(Of Object)()
                        RefreshTubeType(mainTube)
                    End If
                End If
            End With
        Catch ex As System.Exception
            Throw
        Finally
            _tubingSystem.SdoPage.Layers(_tubingSystem.ConvertToActiveFloorLayerKey(ReservedLayerKeys.RefrigerantTubing)).Visible = lyrMix
            _tubingSystem.SdoPage.Layers(ReservedLayerKeys.AutoConnectionsRefrigerant).Visible = lyrMainMidMix
            _tubingSystem.SdoPage.Layers(_tubingSystem.ConvertToActiveFloorLayerKey(ReservedLayerKeys.Accessories)).Visible = lyrOUFP
            _tubingSystem.SdoPage.Layers(ReservedLayerKeys.OutdoorUnit).Visible = lyrOUMix
        End Try
        ' True when the main tube object changed or the connection items were cleared.
        Return mainTubeChanged
    End Function


End Class
