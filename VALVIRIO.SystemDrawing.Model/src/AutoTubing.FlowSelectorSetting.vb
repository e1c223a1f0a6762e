' Places flow selectors and joins points with tubes on the active floor, and supplies the
' block-grid and position tests that automatic tubing uses. SetSingleFlowSelector finds a tube
' attached to each indoor unit's pin and moves a point along it until checkCross finds no tube
' crossing there. It then hands that point to SetFlowSelector, which picks a catalogue master,
' using GetSingleFSseries when no unit type is given, and builds the shape. SetRangeRect must run
' before CheckTubingPattern, because it fills the _ouRangeRect and _iuRangeRect fields that the
' pattern test reads. The geometry helpers work on 200-unit blocks, and in their rectangles Top
' holds the larger Y.
Imports Belnedex.DrawingObjects

Partial Public Class AutoTubing

    ''' <summary>
    ''' Draws a two-vertex tube from startPin to endPin. When the two points are equal, nothing is
    ''' created, so no zero-length tube appears.
    ''' </summary>
    Private Sub ConnectVertices(startPin As SdoPoint, endPin As SdoPoint)
        If Not startPin.Equals(endPin) Then
            Dim newTube As Tube = Nothing
            Dim polyline As SdoPolylineShape = Nothing
            ' InitialTube fills both ByRef variables, and the vertices are then added to the
            ' returned polyline.
            InitialTube(newTube, polyline)
            polyline.Vertexes.Add(startPin)
            polyline.Vertexes.Add(endPin)
            polyline.Refresh()
        End If
    End Sub

    ''' <summary>
    ''' Runs only for 3-way system divisions. It looks for one tube touching each indoor unit pin
    ''' and places one single-port flow selector on it, at a point no other tube crosses.
    ''' </summary>
    Private Sub SetSingleFlowSelector(shapes As List(Of SdoImageShape))
        If _ts.SystemDivision.Is3way Then
            For Each shape As SdoImageShape In shapes
                If TypeOf shape.Tag Is IndoorUnit Then
                    ' (0,0) marks "no tube found"; if it is still (0,0) after the tube scan, no
                    ' selector is placed for this unit.
                    Dim pt As New SdoPoint(0, 0)
                    For Each t As Tube In _ts.Tubes
                        If t.FloorKey = _ts.ActiveFloorKey Then
                            Dim vertexes As SdoPointCollection = t.Shape.Vertexes
                            ' A tube counts as attached when either of its first two vertices is
                            ' identical to the unit pin.
                            If vertexes.Item(0).Identical(shape.Pin) OrElse vertexes.Item(1).Identical(shape.Pin) Then
                                pt = vertexes.Item(0)
                                If t.IsVertical(pt) Then
                                    ' Starts at the tube's midpoint. For example, vertices at Y=0
                                    ' and Y=400 give 200, and the loop below then steps by
                                    ' _returnOffset3 toward vertex 0.
                                    pt.Y = (vertexes.Item(0).Y + vertexes.Item(1).Y) / 2
                                    Do
                                        ' checkCross(True) looks for a horizontal tube passing
                                        ' through pt. Exit For here leaves the For Each over
                                        ' tubes, not just the Do, so the first attached tube found
                                        ' ends the search with pt kept.
                                        If Not checkCross(True, pt) Then
                                            Exit For
                                        End If
                                        ' Each step moves toward vertex 0. In the example above
                                        ' vertex 0 is below the midpoint, so Y goes 200, 200 −
                                        ' _returnOffset3, and so on.
                                        Dim newY As Double = pt.Y + If(vertexes.Item(0).Y > pt.Y, _returnOffset3, -_returnOffset3)
                                        ' The walk stops before it would reach or pass vertex 0,
                                        ' leaving pt at its last tried position, which still has a
                                        ' crossing.
                                        If If(vertexes.Item(0).Y > pt.Y, newY >= vertexes.Item(0).Y, newY <= vertexes.Item(0).Y) Then
                                            Exit For
                                        End If
                                        pt.Y = newY
                                    Loop
                                Else
                                    ' Same walk as the vertical case, on X, using
                                    ' checkCross(False) to look for vertical tubes through pt.
                                    pt.X = (vertexes.Item(0).X + vertexes.Item(1).X) / 2
                                    Do
                                        If Not checkCross(False, pt) Then
                                            Exit For
                                        End If
                                        Dim newX As Double = pt.X + If(vertexes.Item(0).X > pt.X, _returnOffset3, -_returnOffset3)
                                        If If(vertexes.Item(0).X > pt.X, newX >= vertexes.Item(0).X, newX <= vertexes.Item(0).X) Then
                                            Exit For
                                        End If
                                        pt.X = newX
                                    Loop
                                End If
                            End If
                        End If
                    Next
                    If Not pt.Equals(New SdoPoint(0, 0)) Then
                        Dim fs As FlowSelector = Nothing
                        Dim fsShape As SdoImageShape = Nothing
                        ' Multiport is mapped to none here, so SetFlowSelector chooses a
                        ' single-port series via GetSingleFSseries; any other setting is passed
                        ' through unchanged.
                        SetFlowSelector(pt, fs, fsShape, CType(IIf(_ts.UseFsUnit = GlobalModule.UseFsUnits.Multiport, GlobalModule.UseFsUnits.none, _ts.UseFsUnit), GlobalModule.UseFsUnits), FsPortCounts.SingleFs, True)
                    End If
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Returns True when a tube on the active floor has a segment crossing pt at right angles to
    ''' the tested direction. With vertical=True it looks for a horizontal segment at pt.Y whose X
    ''' range strictly contains pt.X; with False, the reverse. A segment that only ends at pt does
    ''' not count.
    ''' </summary>
    Private Function checkCross(vertical As Boolean, pt As SdoPoint) As Boolean
        For Each t As Tube In _ts.Tubes
            If t.FloorKey = _ts.ActiveFloorKey AndAlso t.Shape IsNot Nothing Then
                If vertical Then
                    ' A polyline with fewer than two vertices has no segments, so this loop does
                    ' not run for it.
                    For i As Integer = 0 To t.Shape.Vertexes.Count - 2
                        Dim p1 As SdoPoint = t.Shape.Vertexes.Item(i)
                        Dim p2 As SdoPoint = t.Shape.Vertexes.Item(i + 1)
                        If p1.Y = pt.Y AndAlso p2.Y = pt.Y Then
                            ' Both orders are tested because a segment can be drawn in either
                            ' direction.
                            If p1.X < pt.X AndAlso p2.X > pt.X Then
                                Return True
                            End If
                            If p1.X > pt.X AndAlso p2.X < pt.X Then
                                Return True
                            End If
                        End If
                    Next
                Else
                    For i As Integer = 0 To t.Shape.Vertexes.Count - 2
                        Dim p1 As SdoPoint = t.Shape.Vertexes.Item(i)
                        Dim p2 As SdoPoint = t.Shape.Vertexes.Item(i + 1)
                        If p1.X = pt.X AndAlso p2.X = pt.X Then
                            If p1.Y < pt.Y AndAlso p2.Y > pt.Y Then
                                Return True
                            End If
                            If p1.Y > pt.Y AndAlso p2.Y < pt.Y Then
                                Return True
                            End If
                        End If
                    Next
                End If
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' Picks the first visible, non-kW catalogue master that matches useFsUnit, then adds a
    ''' FlowSelector and its image shape at pt. If nothing matches, no selector is added and fs and
    ''' shape keep the values passed in.
    ''' </summary>
    Private Sub SetFlowSelector(pt As SdoPoint, ByRef fs As FlowSelector, ByRef shape As SdoImageShape, useFsUnit As GlobalModule.UseFsUnits, Optional useFsPortCount As FsPortCounts = FsPortCounts.SingleFs, Optional inFunctionPointLeft As Boolean = True)
        Dim master As FixedFlowSelector = Nothing
        If useFsUnit = GlobalModule.UseFsUnits.none Then
            ' If no single series is allowed either, useFsUnit stays none and the loop below
            ' matches on that value.
            useFsUnit = GetSingleFSseries()
        End If
        For Each d As FixedFlowSelector In FixedDatas.FlowSelectors.Where(Function(hfs) Not hfs.IskW)
            If Not d.HideFlag Then
                ' For a unit value of 0 and for the multi-port series, a master must match the
                ' port count, the series key, the system division (an empty DivisionKeys list
                ' means any division) and the document cycle. Single-port series are matched on
                ' series key alone.
                If CInt(useFsUnit) = 0 Then
                    If d.IsMulti AndAlso d.BranchCount = CInt(useFsPortCount) AndAlso d.SeriesKey = 0 AndAlso (d.DivisionKeys.Count = 0 OrElse d.DivisionKeys.Contains(_ts.SystemDivisionKey)) AndAlso d.Cycle.Contains(CInt(_ts.Document.Properties.Cycle)) Then
                        master = d
                        Exit For
                    End If
                ElseIf useFsUnit = GlobalModule.UseFsUnits.Multiport_UVseries Then
                    If d.IsMulti AndAlso d.BranchCount = CInt(useFsPortCount) AndAlso d.SeriesKey = 5 AndAlso (d.DivisionKeys.Count = 0 OrElse d.DivisionKeys.Contains(_ts.SystemDivisionKey)) AndAlso d.Cycle.Contains(CInt(_ts.Document.Properties.Cycle)) Then
                        master = d
                        Exit For
                    End If
                ElseIf useFsUnit = GlobalModule.UseFsUnits.Multiport_Useries Then
                    If d.IsMulti AndAlso d.BranchCount = CInt(useFsPortCount) AndAlso d.SeriesKey = 1 AndAlso (d.DivisionKeys.Count = 0 OrElse d.DivisionKeys.Contains(_ts.SystemDivisionKey)) AndAlso d.Cycle.Contains(CInt(_ts.Document.Properties.Cycle)) Then
                        master = d
                        Exit For
                    End If
                ElseIf useFsUnit = GlobalModule.UseFsUnits.Singleport_3series Then
                    If Not d.IsMulti AndAlso d.SeriesKey = 3 Then
                        master = d
                        Exit For
                    End If
                ElseIf useFsUnit = GlobalModule.UseFsUnits.Singleport_4series Then
                    If Not d.IsMulti AndAlso d.SeriesKey = 4 Then
                        master = d
                        Exit For
                    End If
                ElseIf useFsUnit = GlobalModule.UseFsUnits.Singleport_Useries Then
                    If Not d.IsMulti AndAlso d.SeriesKey = 1 Then
                        master = d
                        Exit For
                    End If
                ElseIf useFsUnit = GlobalModule.UseFsUnits.Singleport_UVseries Then
                    If Not d.IsMulti AndAlso d.SeriesKey = 5 Then
                        master = d
                        Exit For
                    End If
                End If
            End If
        Next

        If master IsNot Nothing Then
            If _ts.PipingFactor = GlobalModule.PipingFactors.CoolKW Then
                ' For CoolKW piping, the master whose key is 10000 higher replaces the one found,
                ' when such an entry exists.
                Dim kwKey As Integer = master.Key + 10000
                Dim kwSelectors As IEnumerable(Of FixedFlowSelector) = FixedDatas.FlowSelectors.Where(Function(kfs) kfs.Key = kwKey)
                If kwSelectors.Any() Then
                    master = kwSelectors.First()
                End If
            End If
            fs = _ts.FlowSelectors.Add()
            fs.Master = master
            If fs.Master.IsMulti Then
                fs.Direction = GlobalModule.FlowSelectorDirectionKeys.down
                Dim size As SdoSize
                ' The multi-port image is shifted 5 units left and up from pt, and every function
                ' point below is moved by the same offset.
                Dim offset As Integer = 5
                Select Case useFsPortCount
                    Case FsPortCounts.Multi4Port
                        ' The width depends on the port count (4 → _returnOffset5, 6 → 70, 8 →
                        ' _returnOffset9, 12 → 130). The two end points sit at the image's left
                        ' and right edges, at pt.Y + 25.
                        size = New SdoSize(_returnOffset5, _returnOffset3)
                        shape = _ts.SdoPage.Shapes.AddImage(pt, size, _ts.Document.ImageManager.GetImage("tc_mfs-4"), _ts.ConvertToActiveFloorLayerKey(11))
                        shape.Pin = New SdoPoint(shape.Pin.X - offset, shape.Pin.Y + offset)
                        shape.FunctionPoints.Add(CType(0, SdoFunctionPointTypes), pt.X - offset, pt.Y + 15 + 10, 0, False, False, "")
                        shape.FunctionPoints.Add(CType(0, SdoFunctionPointTypes), pt.X + _returnOffset5 - offset, pt.Y + 15 + 10, 0, False, False, "")
                    Case FsPortCounts.Multi6Port
                        size = New SdoSize(70, _returnOffset3)
                        shape = _ts.SdoPage.Shapes.AddImage(pt, size, _ts.Document.ImageManager.GetImage("tc_mfs-6"), _ts.ConvertToActiveFloorLayerKey(11))
                        shape.Pin = New SdoPoint(shape.Pin.X - offset, shape.Pin.Y + offset)
                        shape.FunctionPoints.Add(CType(0, SdoFunctionPointTypes), pt.X - offset, pt.Y + 15 + 10, 0, False, False, "")
                        shape.FunctionPoints.Add(CType(0, SdoFunctionPointTypes), pt.X + 70 - offset, pt.Y + 15 + 10, 0, False, False, "")
                    Case FsPortCounts.Multi8Port
                        size = New SdoSize(_returnOffset9, _returnOffset3)
                        shape = _ts.SdoPage.Shapes.AddImage(pt, size, _ts.Document.ImageManager.GetImage("tc_mfs-8"), _ts.ConvertToActiveFloorLayerKey(11))
                        shape.Pin = New SdoPoint(shape.Pin.X - offset, shape.Pin.Y + offset)
                        shape.FunctionPoints.Add(CType(0, SdoFunctionPointTypes), pt.X - offset, pt.Y + 15 + 10, 0, False, False, "")
                        shape.FunctionPoints.Add(CType(0, SdoFunctionPointTypes), pt.X + _returnOffset9 - offset, pt.Y + 15 + 10, 0, False, False, "")
                    Case FsPortCounts.Multi12Port
                        size = New SdoSize(130, _returnOffset3)
                        shape = _ts.SdoPage.Shapes.AddImage(pt, size, _ts.Document.ImageManager.GetImage("tc_mfs-12"), _ts.ConvertToActiveFloorLayerKey(11))
                        shape.Pin = New SdoPoint(shape.Pin.X - offset, shape.Pin.Y + offset)
                        shape.FunctionPoints.Add(CType(0, SdoFunctionPointTypes), pt.X - offset, pt.Y + 15 + 10, 0, False, False, "")
                        shape.FunctionPoints.Add(CType(0, SdoFunctionPointTypes), pt.X + 130 - offset, pt.Y + 15 + 10, 0, False, False, "")
                End Select
                ' Adds one branch point per port, 10 units apart, at pt.Y + 5. For example, a
                ' 4-branch master gives X offsets 5, 15, 25 and 35 from pt.X.
                For i As Integer = 0 To fs.Master.BranchCount - 1
                    shape.FunctionPoints.Add(CType(0, SdoFunctionPointTypes), pt.X + 10 * (1 + i) - offset, pt.Y - 10 + 15, 0, False, False, "")
                Next
            ElseIf fs.Master.SeriesKey = 3 Then
                shape = _ts.SpgAddSdoImageShape(_ts.SdoPage.Shapes, pt, "tc_singlefs_3", ObjectTypeKeys.電磁弁, CType(_ts.ConvertToActiveFloorLayerKey(11), GlobalModule.ReservedLayerKeys), False)
            ElseIf fs.Master.SeriesKey = 4 Then
                shape = _ts.SpgAddSdoImageShape(_ts.SdoPage.Shapes, pt, "tc_singlefs_4", ObjectTypeKeys.電磁弁, CType(_ts.ConvertToActiveFloorLayerKey(11), GlobalModule.ReservedLayerKeys), False)
            ElseIf fs.Master.SeriesKey = 1 Then
                ' Series 1 and 5 reuse the series-3 image; only series 4 has its own.
                shape = _ts.SpgAddSdoImageShape(_ts.SdoPage.Shapes, pt, "tc_singlefs_3", ObjectTypeKeys.電磁弁, CType(_ts.ConvertToActiveFloorLayerKey(11), GlobalModule.ReservedLayerKeys), False)
            ElseIf fs.Master.SeriesKey = 5 Then
                shape = _ts.SpgAddSdoImageShape(_ts.SdoPage.Shapes, pt, "tc_singlefs_3", ObjectTypeKeys.電磁弁, CType(_ts.ConvertToActiveFloorLayerKey(11), GlobalModule.ReservedLayerKeys), False)
            End If
            shape.PinType = CType(4, SdoShapePinTypes)
            ' Centring the picture moves its function points along. A single flow selector's one
            ' point was made on the pin, where the tube is split, so it goes back there.
            If Not fs.Master.IsMulti Then shape.FunctionPoints(0).Location = shape.Pin
            ' The selector and its shape point at each other through fs.Shape and shape.Tag, which
            ' is how later code finds the selector from a shape.
            fs.Shape = shape
            fs.Direction = GlobalModule.FlowSelectorDirectionKeys.down
            fs.SetImageSize(shape, useFsUnit)
            shape.Tag = fs
            shape.SizeLocked = True
            shape.Refresh()
        End If
    End Sub

    ''' <summary>
    ''' Returns the single-port series allowed for the current division. Because the loop never
    ''' exits early, the last visible catalogue entry that qualifies wins. For example, qualifying
    ''' series 3 and then 4 return Singleport_4series. Returns none if SystemDivision is Nothing or
    ''' nothing qualifies.
    ''' </summary>
    Private Function GetSingleFSseries() As GlobalModule.UseFsUnits
        Dim result As GlobalModule.UseFsUnits = GlobalModule.UseFsUnits.none
        If _ts.SystemDivision IsNot Nothing Then
            For Each d As FixedFlowSelector In FixedDatas.FlowSelectors.Where(Function(f) Not f.HideFlag AndAlso Not f.IsMulti)
                If d.DivisionKeys.Count = 0 OrElse d.DivisionKeys.Contains(_ts.SystemDivisionKey) Then
                    Select Case d.SeriesKey
                        Case 3
                            ' A series counts only if the division does not list it as unused.
                            If Not _ts.SystemDivision.UnusedFSSeries(GlobalModule.UseFsUnits.Singleport_3series) Then
                                result = GlobalModule.UseFsUnits.Singleport_3series
                            End If
                        Case 4
                            If Not _ts.SystemDivision.UnusedFSSeries(GlobalModule.UseFsUnits.Singleport_4series) Then
                                result = GlobalModule.UseFsUnits.Singleport_4series
                            End If
                        Case 1
                            If Not _ts.SystemDivision.UnusedFSSeries(GlobalModule.UseFsUnits.Singleport_Useries) Then
                                result = GlobalModule.UseFsUnits.Singleport_Useries
                            End If
                        Case 5
                            If Not _ts.SystemDivision.UnusedFSSeries(GlobalModule.UseFsUnits.Singleport_UVseries) Then
                                result = GlobalModule.UseFsUnits.Singleport_UVseries
                            End If
                    End Select
                End If
            Next
        End If
        Return result
    End Function

    ''' <summary>
    ''' Sets _ouRangeRect to the block holding the start pin, and _iuRangeRect to the smallest
    ''' block-aligned box that holds all end pins.
    ''' </summary>
    Private Sub SetRangeRect(startShape As SdoImageShape, endShapeList As List(Of SdoImageShape))
        _ouRangeRect = New GlobalModule.SdoRectangle(Double.MaxValue, 0, 0, Double.MaxValue)
        ' Starts inverted (Left at MaxValue, Right at 0, and Top 0 below Bottom), so the first end
        ' block replaces every edge. With no non-Nothing end shapes it stays inverted.
        _iuRangeRect = New GlobalModule.SdoRectangle(Double.MaxValue, 0, 0, Double.MaxValue)
        ' Replaces the placeholder set just above.
        _ouRangeRect = GlobalModule.GetBlockRect(startShape.Pin)
        For Each endShape As SdoImageShape In endShapeList
            If endShape IsNot Nothing Then
                Dim rect As GlobalModule.SdoRectangle = GlobalModule.GetBlockRect(endShape.Pin)
                If rect.Left < _iuRangeRect.Left Then
                    _iuRangeRect.Left = rect.Left
                End If
                If rect.Top > _iuRangeRect.Top Then
                    _iuRangeRect.Top = rect.Top
                End If
                If rect.Right > _iuRangeRect.Right Then
                    _iuRangeRect.Right = rect.Right
                End If
                If rect.Bottom < _iuRangeRect.Bottom Then
                    _iuRangeRect.Bottom = rect.Bottom
                End If
            End If
        Next
    End Sub

    Private Function GetCorrectCoordinate(coordinate As Double, Optional roundUp As Boolean = False) As Double
        ' Snaps to the 200 grid. CLng rounds, then \ truncates toward zero: 450 → 400, or 600 with
        ' roundUp. roundUp always adds 200, so 400 with roundUp becomes 600, and -50 snaps to 0.
        Return (CLng(coordinate) \ 200L) * 200L + If(roundUp, 200, 0)
    End Function

    ''' <summary>
    ''' Returns the shape's bounding box widened outward to whole 200-unit blocks. For example, pin
    ''' (250,250) with size 100×100 spans 200..300, which gives Left 200, Right 400, Bottom 200 and
    ''' Top 400.
    ''' </summary>
    Private Function GetDisableSetArea(shape As SdoShape) As GlobalModule.SdoRectangle
        Dim topLeft As New SdoPoint(shape.Pin.X - shape.Width * 0.5, shape.Pin.Y - shape.Height * 0.5)
        Dim bottomRight As New SdoPoint(shape.Pin.X + shape.Width * 0.5, shape.Pin.Y + shape.Height * 0.5)
        Dim startBlock As New SdoPoint(CLng(topLeft.X) \ 200L, CLng(topLeft.Y) \ 200L)
        Dim endBlock As New SdoPoint(CLng(bottomRight.X) \ 200L, CLng(bottomRight.Y) \ 200L)
        Return New GlobalModule.SdoRectangle(startBlock.X * 200, (endBlock.Y + 1) * 200, (endBlock.X + 1) * 200, startBlock.Y * 200)
    End Function

    ''' <summary>
    ''' Classifies where the outdoor-unit block lies against the indoor-unit range. A vertical key
    ''' from the first If chain is added to a horizontal offset of 1 to 6 from the second.
    ''' SetRangeRect must have run first.
    ''' </summary>
    Private Function CheckTubingPattern(ByRef tubingFlow As Boolean, Optional ByRef ouInner As Boolean = False, Optional useFs As Boolean = False) As OutdoorUnitPositionKeys
        ' With useFs, the outdoor unit must sit a further 200 units above the indoor range to
        ' count as 上外 or 上端. For example, an indoor Top of 800 then needs an outdoor Bottom of at
        ' least 1000.
        Dim margin As Double = If(useFs, 200, 0)
        Dim positionKey As OutdoorUnitPositionKeys = OutdoorUnitPositionKeys.none
        If _ouRangeRect.Bottom >= _iuRangeRect.Top + margin Then
            positionKey = OutdoorUnitPositionKeys.上外
        ElseIf _ouRangeRect.Top = _iuRangeRect.Top + margin Then
            positionKey = OutdoorUnitPositionKeys.上端
        ElseIf _ouRangeRect.Bottom = _iuRangeRect.Bottom Then
            positionKey = OutdoorUnitPositionKeys.下端
        ElseIf _ouRangeRect.Bottom < _iuRangeRect.Bottom Then
            positionKey = OutdoorUnitPositionKeys.下外
        Else
            positionKey = OutdoorUnitPositionKeys.内側
        End If

        ' Offsets: 1 when the block lies wholly left, 2 or 5 when a left or right edge lines up, 6
        ' when it lies wholly right. Otherwise 3 or 4, depending on whether the block's centre is
        ' at or left of the indoor range's centre (sums of edges are compared to avoid halving).
        If _ouRangeRect.Right <= _iuRangeRect.Left Then
            positionKey = CType(positionKey + 1, OutdoorUnitPositionKeys)
        ElseIf _ouRangeRect.Left = _iuRangeRect.Left Then
            positionKey = CType(positionKey + 2, OutdoorUnitPositionKeys)
            ' ouInner is only ever set True here, never reset, so it keeps the caller's value for
            ' offsets 1 and 6.
            ouInner = True
        ElseIf _ouRangeRect.Right = _iuRangeRect.Right Then
            positionKey = CType(positionKey + 5, OutdoorUnitPositionKeys)
            ouInner = True
        ElseIf _ouRangeRect.Left >= _iuRangeRect.Right Then
            positionKey = CType(positionKey + 6, OutdoorUnitPositionKeys)
        ElseIf _ouRangeRect.Left + _ouRangeRect.Right <= _iuRangeRect.Left + _iuRangeRect.Right Then
            positionKey = CType(positionKey + 3, OutdoorUnitPositionKeys)
            ouInner = True
        Else
            positionKey = CType(positionKey + 4, OutdoorUnitPositionKeys)
            ouInner = True
        End If

        Select Case positionKey
            ' tubingFlow is True for none and the fifteen keys listed, and False for every other
            ' combination.
            Case OutdoorUnitPositionKeys.none,
                 OutdoorUnitPositionKeys.上外左外, OutdoorUnitPositionKeys.上外左端, OutdoorUnitPositionKeys.上外左内,
                 OutdoorUnitPositionKeys.上端左外, OutdoorUnitPositionKeys.上端左端, OutdoorUnitPositionKeys.上端左内,
                 OutdoorUnitPositionKeys.内側左外, OutdoorUnitPositionKeys.内側左端, OutdoorUnitPositionKeys.内側左内,
                 OutdoorUnitPositionKeys.下端左外, OutdoorUnitPositionKeys.下端左端, OutdoorUnitPositionKeys.下端左内,
                 OutdoorUnitPositionKeys.下外左外, OutdoorUnitPositionKeys.下外左端, OutdoorUnitPositionKeys.下外左内
                tubingFlow = True
            Case Else
                tubingFlow = False
        End Select
        Return positionKey
    End Function

    ''' <summary>
    ''' Returns the grid block holding the shape's pin. It picks the first i with pin ≤ 200·i, so
    ''' X=450 gives centre 500. A coordinate exactly on a boundary, such as 400, falls in the lower
    ''' block (centre 300).
    ''' </summary>
    Private Function GetShapeRectangle(shape As SdoImageShape) As GlobalModule.SdoRectangle
        Dim x As Double = shape.Pin.X
        Dim y As Double = shape.Pin.Y
        Dim blockSize As Integer = 200
        Dim halfBlock As Integer = 100
        Dim center As New SdoPoint(0, 0)
        ' If the pin lies beyond the canvas block count, that centre coordinate stays 0.
        For i As Integer = 1 To _ts.CanvasBlockCount_X
            If x <= blockSize * i Then
                center.X = blockSize * i - halfBlock
                Exit For
            End If
        Next
        For i As Integer = 1 To _ts.CanvasBlockCount_Y
            If y <= blockSize * i Then
                center.Y = blockSize * i - halfBlock
                Exit For
            End If
        Next
        Return GlobalModule.GetBlockRect(center)
    End Function

    ''' <summary>
    ''' True when the end shape is too close to the start shape to route between them. This is so
    ''' when the end pin lies inside the start shape's block area, or when the two pins share an X
    ''' and the Y gap is strictly between −360 and 160.
    ''' </summary>
    Private Function TooNearStartAndEndShape(startSP As SdoShape, endSP As SdoShape, Optional checkYWide As Boolean = False) As Boolean
        Dim area As GlobalModule.SdoRectangle = GetDisableSetArea(startSP)
        If area.Left <= endSP.Pin.X AndAlso endSP.Pin.X <= area.Right Then
            If area.Bottom <= endSP.Pin.Y AndAlso endSP.Pin.Y <= area.Top Then
                Return True
            End If
            ' With checkYWide, an end pin within the area's X columns is also too near when it
            ' falls inside that Y window, even outside the area's own rows.
            If checkYWide Then
                Dim dy As Integer = CInt(endSP.Pin.Y - startSP.Pin.Y)
                If -360 < dy AndAlso dy < 160 Then
                    Return True
                End If
            End If
        End If
        If startSP.Pin.X = endSP.Pin.X Then
            ' Example: a start at Y=1000 makes an end at 1150 (dy 150) too near, while 1160 (dy
            ' 160) and 640 (dy −360) are not.
            Dim dy As Integer = CInt(endSP.Pin.Y - startSP.Pin.Y)
            If -360 < dy AndAlso dy < 160 Then
                Return True
            End If
        End If
        Return False
    End Function

    ''' <summary>
    ''' Deletes every tube found on the refrigerant-tubing layer at each indoor unit's corrected
    ''' pin. Its size text, lead line and comment entry go with it.
    ''' </summary>
    Private Sub RemoveExistingTube(iduList As IEnumerable(Of IndoorUnit))
        Dim page As SdoPage = _ts.SdoPage
        For Each idu As IndoorUnit In iduList
            ' Computed once per unit, because the loop below keeps searching the same point.
            Dim pt As SdoPoint = GetCorrectedPoint(idu.Shape.Pin, Nothing)
            Dim found As SdoShape = _ts.SearchSdoShapeEx(page, pt, GlobalModule.ReservedLayerKeys.RefrigerantTubing, CType(0, SdoShapeTypes), Nothing, 1)
            ' The search repeats after each removal so that further tubes at the same point are
            ' found. It stops when nothing is found or when the shape found is not tagged with a
            ' Tube.
            Do While found IsNot Nothing
                If found.Tag IsNot Nothing AndAlso TypeOf found.Tag Is Tube Then
                    Dim t As Tube = CType(found.Tag, Tube)
                    If page.Shapes.Contains(t.Shape) Then
                        page.Shapes.Remove(t.Shape, True)
                        If t.SizeText IsNot Nothing Then
                            If t.SizeText.Shape IsNot Nothing AndAlso page.Shapes.Contains(t.SizeText.Shape) Then
                                page.Shapes.Remove(t.SizeText.Shape, True)
                                ' The lead line is only removed when the size text shape was still
                                ' on the page.
                                If t.SizeText.LeadLine IsNot Nothing Then
                                    page.Shapes.Remove(t.SizeText.LeadLine, True)
                                    t.SizeText.LeadLine = Nothing
                                End If
                            End If
                            ' The size text leaves the comment list whenever the tube has one,
                            ' even if its shape was already off the page.
                            _ts.Comments.Remove(t.SizeText)
                        End If
                        _ts.Tubes.Remove(t)
                    End If
                    found = _ts.SearchSdoShapeEx(page, pt, GlobalModule.ReservedLayerKeys.RefrigerantTubing, CType(0, SdoShapeTypes), Nothing, 1)
                Else
                    Exit Do
                End If
            Loop
        Next
    End Sub

End Class
