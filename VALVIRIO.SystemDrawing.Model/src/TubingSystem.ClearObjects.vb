' Removes drawing objects of a tubing system from two places: the page's shape collection
' (_sdoPage) and the typed lists that track those objects. It also rebuilds derived state after a
' document is opened. For most objects, the shape and any lead line, name text or room-name
' comment leave the page first, then the object leaves its list. Objects that stay have their
' InItems/OutItems cleared so they no longer point at removed tubes. ClearTubingObjects clears the
' active floor of a building-structured system and otherwise hands over to ClearTubingObjectsProc;
' ClearIMSSystem and ClearAll_forQuotationUser call it before emptying whole lists, and
' AfterOpenProcedure runs a fixed chain of refresh calls.
Imports Belnedex.DrawingObjects
Imports System.Math
Imports ST.Windows.Drawing
Imports ST.Windows.Controls

Partial Public Class TubingSystem
    Inherits DocumentDataCountKeyObjectItemBase(Of TubingSystems, TubingSystem)


    ''' <summary>
    ''' Clears the tubing objects of the active floor. When clearButtonPressed is True, flow
    ''' selectors that are multi or have no master are kept, and header joints are left alone. When
    ''' it is False, every active-floor flow selector and header joint is removed as well.
    ''' </summary>
    Public Sub ClearTubingObjects(Optional ByVal clearButtonPressed As Boolean = False)
        ' The per-floor removal below runs only when floors exist and the structure is Building;
        ' every other case goes to ClearTubingObjectsProc with the same flag.
        If Me.Floors.Any AndAlso Me.FloorStructure = GlobalModule.FloorStructureKey.Building Then

            ' Every loop here runs from the last index down to 0, so removing item i never shifts
            ' an item not yet visited. With three branches the order is 2, 1, 0. An empty list
            ' gives count = -1, and the loop body never runs.
            Dim count = _branches.Count - 1
            For i As Integer = count To 0 Step -1
                Dim branchItem = _branches.ItemAt(i)
                If branchItem.FloorKey = ActiveFloorKey Then
                    If branchItem.Shape IsNot Nothing Then
                        ' The shape leaves the page before the item leaves its list. An item with
                        ' no shape is still removed from the list.
                        Me._sdoPage.Shapes.Remove(branchItem.Shape, True)
                    End If
                    _branches.Remove(branchItem)
                End If
            Next

            count = _tubes.Count - 1
            For i As Integer = count To 0 Step -1
                Dim tubeItem = _tubes.ItemAt(i)
                If tubeItem.FloorKey = ActiveFloorKey Then
                    If tubeItem.Shape IsNot Nothing Then
                        Me._sdoPage.Shapes.Remove(tubeItem.Shape, True)
                    End If
                    _tubes.Remove(tubeItem)
                End If
            Next

            ' The clear-button path filters on the master. A selector with no master, or with a
            ' multi master, stays in _flowSelectors with its shape and battery icon.
            If clearButtonPressed Then
                count = _flowSelectors.Count - 1
                For i As Integer = count To 0 Step -1
                    Dim selectorItem = _flowSelectors.ItemAt(i)
                    If selectorItem.Master IsNot Nothing AndAlso selectorItem.Master.IsMulti = False _
                            AndAlso selectorItem.FloorKey = ActiveFloorKey Then
                        If selectorItem.Shape IsNot Nothing Then
                            Me._sdoPage.Shapes.Remove(selectorItem.Shape, True)
                        End If
                        ' Removes the floor-layer icon shapes for this selector's floor; see
                        ' RemoveBatteryIcon.
                        RemoveBatteryIcon(selectorItem)
                        _flowSelectors.Remove(selectorItem)
                    End If
                Next
            Else
                count = _flowSelectors.Count - 1
                For i As Integer = count To 0 Step -1
                    Dim selectorItem = _flowSelectors.ItemAt(i)
                    If selectorItem.FloorKey = ActiveFloorKey Then
                        If selectorItem.Shape IsNot Nothing Then
                            Me._sdoPage.Shapes.Remove(selectorItem.Shape, True)
                        End If
                        RemoveBatteryIcon(selectorItem)
                        _flowSelectors.Remove(selectorItem)
                    End If
                Next
                ' Header joints are removed only on the non-button path.
                count = _headerJoints.Count - 1
                For i As Integer = count To 0 Step -1
                    Dim jointItem = _headerJoints.ItemAt(i)
                    If jointItem.FloorKey = ActiveFloorKey Then
                        If jointItem.Shape IsNot Nothing Then
                            Me._sdoPage.Shapes.Remove(jointItem.Shape, True)
                        End If
                        _headerJoints.Remove(jointItem)
                    End If
                Next
            End If

            ' A PMV kit can own a room-name shape whose Tag holds a Comment. That comment is taken
            ' out of _comments here so the list keeps no entry whose shape was just removed.
            count = _pmvKits.Count - 1
            For i As Integer = count To 0 Step -1
                Dim kitItem = _pmvKits.ItemAt(i)
                If kitItem.FloorKey = ActiveFloorKey Then
                    If kitItem.Shape IsNot Nothing Then
                        Me._sdoPage.Shapes.Remove(kitItem.Shape, True)
                    End If
                    If kitItem.RoomNameShape IsNot Nothing Then
                        Me._sdoPage.Shapes.Remove(kitItem.RoomNameShape, True)
                        If kitItem.RoomNameShape.Tag IsNot Nothing Then
                            ' Tag is expected to be a Comment whenever it is set; CType throws for
                            ' any other type.
                            Dim roomComment = CType(kitItem.RoomNameShape.Tag, Comment)
                            If roomComment IsNot Nothing Then
                                _comments.Remove(roomComment)
                            End If
                        End If
                    End If

                    _pmvKits.Remove(kitItem)
                End If
            Next

            count = _ballValves.Count - 1
            For i As Integer = count To 0 Step -1
                Dim valveItem = _ballValves.ItemAt(i)
                If valveItem.FloorKey = ActiveFloorKey Then
                    If valveItem.Shape IsNot Nothing Then
                        Me._sdoPage.Shapes.Remove(valveItem.Shape, True)
                    End If
                    _ballValves.Remove(valveItem)
                End If
            Next

            count = _endCaps.Count - 1
            For i As Integer = count To 0 Step -1
                Dim capItem = _endCaps.ItemAt(i)
                If capItem.FloorKey = ActiveFloorKey Then
                    If capItem.Shape IsNot Nothing Then
                        Me._sdoPage.Shapes.Remove(capItem.Shape, True)
                    End If
                    _endCaps.Remove(capItem)
                End If
            Next

            count = _shutoffValves.Count - 1
            For i As Integer = count To 0 Step -1
                Dim shutoffItem = _shutoffValves.ItemAt(i)
                If shutoffItem.FloorKey = ActiveFloorKey Then
                    If shutoffItem.Shape IsNot Nothing Then
                        Me._sdoPage.Shapes.Remove(shutoffItem.Shape, True)
                    End If
                    RemoveBatteryIcon(shutoffItem)
                    _shutoffValves.Remove(shutoffItem)
                End If
            Next

            count = _pageBreaks.Count - 1
            For i As Integer = count To 0 Step -1
                Dim breakItem = _pageBreaks.ItemAt(i)
                If breakItem.FloorKey = ActiveFloorKey Then
                    If breakItem.Shape IsNot Nothing Then
                        Me._sdoPage.Shapes.Remove(breakItem.Shape, True)
                    End If
                    _pageBreaks.Remove(breakItem)
                End If
            Next

            ' Shapes on these two reserved layers are removed through _drawing as a whole, without
            ' a per-object list.
            _drawing.RemoveShapesByLayerKey(Me._sdoPage, ReservedLayerKeys.PipingAccessories)
            _drawing.RemoveShapesByLayerKey(Me._sdoPage, ReservedLayerKeys.FreeEffect)

            ' _comments changes inside the loop. After each removal, the For Each is left and
            ' restarted from the first comment, and the Do ends after a full pass with no removal.
            ' For example, three matching comments take four passes.
            Dim stopFlag As Boolean = False
            Do
                stopFlag = False
                For Each commentItem As Comment In _comments
                    ' Only comments whose shape sits on the active-floor versions of layers 102 or
                    ' 120 are candidates.
                    If commentItem.Shape.LayerKey = ConvertToActiveFloorLayerKey(102) OrElse commentItem.Shape.LayerKey = ConvertToActiveFloorLayerKey(120) Then
                        ' When the clear button is pressed, comments owned by a flow selector
                        ' kept above (a multi one, or one without a master) are kept. In every
                        ' other case the matching comment is removed.
                        If Not clearButtonPressed OrElse Not TypeOf (commentItem.OwnerObject) Is FlowSelector OrElse CType(commentItem.OwnerObject, FlowSelector).Master IsNot Nothing AndAlso Not CType(commentItem.OwnerObject, FlowSelector).Master.IsMulti Then
                            ' The shape and lead line are removed only if the page still holds the
                            ' shape's key, but the comment leaves _comments in either case.
                            If Me._sdoPage.Shapes.Contains(commentItem.Shape.Key) Then
                                If commentItem.LeadLine IsNot Nothing Then
                                    Me._sdoPage.Shapes.Remove(commentItem.LeadLine, True)
                                End If
                                Me._sdoPage.Shapes.Remove(commentItem.Shape, True)
                            End If
                            _comments.Remove(commentItem)
                            stopFlag = True
                            Exit For
                        End If
                    End If
                Next
            Loop While stopFlag

            ' Outdoor-unit links are reset only when the first outdoor unit is on the active
            ' floor. With no set outdoor unit, each unit's OutItems is cleared; otherwise only the
            ' main pipe connect tee's OutItems is cleared. _mainTube is dropped in both cases.
            If _outdoorUnits.Any AndAlso _outdoorUnits.First.FloorKey = ActiveFloorKey Then '室外機のみ
                If _setOutdoorUnit Is Nothing Then
                    For Each word In _outdoorUnits
                        word.OutItems.Clear()
                    Next
                Else
                    Dim mainTee = _connection.GetMainPipeConnectTees
                    If mainTee IsNot Nothing Then
                        mainTee.OutItems.Clear()
                    End If
                End If
                _mainTube = Nothing
            End If
            ' Indoor units on the active floor keep their place but lose their incoming links,
            ' because the tubes behind them were removed above.
            For Each indoorItem In _indoorUnits
                If indoorItem.FloorKey = ActiveFloorKey Then
                    indoorItem.InItems.Clear()
                End If
            Next
            ' Any selector still in the list here, such as one kept on the clear-button path,
            ' loses both its incoming and outgoing links.
            For Each selectorItem In _flowSelectors
                If selectorItem.FloorKey = ActiveFloorKey Then
                    selectorItem.InItems.Clear()
                    selectorItem.OutItems.Clear()
                End If
            Next
            ' This loop has no floor filter, so shutoff valves on every floor lose their links.
            For Each shutoffItem In _shutoffValves
                shutoffItem.InItems.Clear()
                shutoffItem.OutItems.Clear()
            Next
        Else
            ClearTubingObjectsProc(clearButtonPressed)
        End If
    End Sub

    ''' <summary>
    ''' Empties the whole system. Every comment's image, parent shape, lead line and shape leave the
    ''' page while _comments is still filled. ClearTubingObjects(True) then runs its active-floor
    ''' sweep, and only after that are the comment, tube, outdoor and indoor lists cleared. Leftover
    ''' shapes are then removed by fixed keys, and ErrorCheck(False) runs on the emptied page.
    ''' </summary>
    Public Sub ClearIMSSystem()
        For Each commentItem In Comments
            If commentItem.ImageShape IsNot Nothing Then
                SdoPage.Shapes.Remove(commentItem.ImageShape, True)
            End If
            If commentItem.Shape.ParentShape IsNot Nothing Then
                SdoPage.Shapes.Remove(commentItem.Shape.ParentShape, True)
            End If
            If commentItem.LeadLine IsNot Nothing Then
                SdoPage.Shapes.Remove(commentItem.LeadLine, True)
            End If
            ' Shape is used without a null check here and above, so each comment is expected to
            ' have one.
            SdoPage.Shapes.Remove(commentItem.Shape, True)
        Next

        ' With True, flow selectors that are multi or have no master, and header joints, survive
        ' this call. This method goes on to clear only the lists named below.
        ClearTubingObjects(True)

        _comments.Clear()
        _tubes.Clear()
        _outdoorUnits.Clear()
        _indoorUnits.Clear()

        ' Each _jointIMS entry is emptied through its own Clear rather than the list being
        ' emptied.
        For Each joint In _jointIMS
            joint.Clear()
        Next

        ' Each RemoveAll call takes one fixed key, and ClearAll_forQuotationUser uses the same set
        ' of keys.
        _sdoPage.Shapes.RemoveAll(10)
        _sdoPage.Shapes.RemoveAll(108)  '美観向上カバー情報
        _sdoPage.Shapes.RemoveAll(102)
        _sdoPage.Shapes.RemoveAll(11)
        _sdoPage.Shapes.RemoveAll(2)
        _sdoPage.Shapes.RemoveAll(3)
        _sdoPage.Shapes.RemoveAll(4)
        _sdoPage.Shapes.RemoveAll(5)

        _sdoPage.ViewMidShapes.Clear()
        ErrorCheck(False)
    End Sub

    ''' <summary>
    ''' Same steps as ClearIMSSystem, except the outdoor units, indoor units and _jointIMS are kept
    ''' and ErrorCheck is not called.
    ''' </summary>
    Public Sub ClearAll_forQuotationUser()

        For Each commentItem In Comments
            If commentItem.ImageShape IsNot Nothing Then
                SdoPage.Shapes.Remove(commentItem.ImageShape, True)
            End If
            If commentItem.Shape.ParentShape IsNot Nothing Then
                SdoPage.Shapes.Remove(commentItem.Shape.ParentShape, True)
            End If
            If commentItem.LeadLine IsNot Nothing Then
                SdoPage.Shapes.Remove(commentItem.LeadLine, True)
            End If
            SdoPage.Shapes.Remove(commentItem.Shape, True)
        Next

        ClearTubingObjects(True)

        _comments.Clear()

        _tubes.Clear()

        _sdoPage.Shapes.RemoveAll(10)
        _sdoPage.Shapes.RemoveAll(108)      '美観向上カバー情報
        _sdoPage.Shapes.RemoveAll(102)
        _sdoPage.Shapes.RemoveAll(11)
        _sdoPage.Shapes.RemoveAll(2)
        _sdoPage.Shapes.RemoveAll(3)
        _sdoPage.Shapes.RemoveAll(4)
        _sdoPage.Shapes.RemoveAll(5)
        _sdoPage.ViewMidShapes.Clear()
    End Sub

    ''' <summary>
    ''' Rebuilds derived drawing state after a document is opened, in a fixed order. RefreshRiser
    ''' runs once before and once after the wiring refreshes, and ErrorCheck runs only after model
    ''' numbers, PMV kits, the information layer and the shape order are refreshed.
    ''' </summary>
    Public Sub AfterOpenProcedure()
        RefreshBranch()
        ' Connection tubes between outdoor units are refreshed only when there is more than one
        ' unit.
        If _outdoorUnits.Count > 1 Then
            _connection.RefreshOutdoorUnitConnectionTubes()
        End If
        If isLargePAC Then
            ' The range is inclusive, so System1 through System3 are each visited. Only the first
            ' unit of each position is resized.
            For pos As LargePACSysPos = LargePACSysPos.System1 To LargePACSysPos.System3
                If LargePACUnits(pos).Units.Any Then
                    Dim unit As OutdoorUnit = LargePACUnits(pos).Units.First
                    If unit.Shape IsNot Nothing AndAlso unit.Master IsNot Nothing Then
                        Dim fileName As String = unit.Master.ImageName
                        ' A set unit's image takes priority over the master's image.
                        If LargePACUnits(pos).SetUnit IsNot Nothing Then
                            fileName = LargePACUnits(pos).SetUnit.ImageName
                        End If
                        Dim unitImage As System.Drawing.Image = Me.Document.ImageManager.GetImage(fileName)
                        Dim width As Double = 0
                        Dim height As Double = 0
                        ' The longer side of the image becomes 80 + 10 * _outdoorUnitZoom, and the
                        ' other side keeps the image's proportions. With zoom 2 and a 200x100
                        ' image, width is 100 and height is 100 * 100 / 200 = 50. A square image
                        ' takes the Else branch.
                        If unitImage.Width > unitImage.Height Then
                            width = (80 + (10 * _outdoorUnitZoom))
                            height = width * unitImage.Height / unitImage.Width
                        Else
                            height = (80 + (10 * _outdoorUnitZoom))
                            width = height * unitImage.Width / unitImage.Height
                        End If

                        unit.Shape.Image = unitImage
                        unit.Shape.Height = height
                        unit.Shape.Width = width
                        unit.Shape.Refresh()
                    End If
                End If
            Next
        End If
        RefreshRiser()
        _connection.RefreshConnections()   '2021/04/20 : TR-TE-0033
        ClearIllegalShutoffValve()
        ' Both wiring refreshes sit in a Try with an empty Catch, so an exception there is
        ' discarded and the rest of the chain still runs.
        If SeparateFloorManualWiringFlag Then
            Try
                Call RefreshControlWiringObjects()
                Call _connection.RefreshControlWireInOuts()
            Catch ex As Exception
            End Try
        End If

        If SeparateFloorManualPowerWiringFlag Then
            Try
                ' Power wire in/outs are refreshed once per floor key; with no floors, -1 is
                ' passed instead.
                If Me.Floors.Any Then
                    For Each floorItem In Me.Floors
                        _connection.RefreshPowerWireInOuts(floorItem.Key, , True)
                    Next
                Else
                    _connection.RefreshPowerWireInOuts(-1, , True)
                End If
                Call RefreshPowerWiringObjects()
            Catch ex As Exception
            End Try
        End If
        RefreshRiser()

        RefreshModelNumbers()
        RefreshPMVKits()

        _drawing.RefreshInformationLayer(False, False)
        CollectShapeOrder(_sdoPage.Shapes)
        ErrorCheck()
        _drawing.UpdateSystemBorder()
    End Sub

    ''' <summary>
    ''' Finds end caps fed by a tube whose own first in-item is a 分岐菅, a non-multi flow selector
    ''' with a master, or a シャットオフバルブ. The tube's OutItems is cleared and EndCapConnect is set to
    ''' False, then the caps are removed. Caps are gathered into ecs first, and _EndCaps is changed
    ''' only after its enumeration ends.
    ''' </summary>
    Private Sub romoveEndCaps()
        Dim ecs As New List(Of EndCap)
        For Each ec In _EndCaps
            If ec.InItems.Count > 0 Then
                ' Only the first in-item of the cap, and then of the tube, is inspected.
                Dim trInMotion = TryCast(ec.InItems(0), Tube)
                If trInMotion.InItems.Count > 0 Then
                    Dim inItemInMotion As Boolean = False
                    Select Case GetObjectType(trInMotion.InItems(0))
                        Case ObjectTypeKeys.分岐菅
                            inItemInMotion = True
                        Case ObjectTypeKeys.電磁弁
                            Dim fs = CType(trInMotion.InItems(0), FlowSelector)
                            If fs.Master IsNot Nothing AndAlso fs.Master.IsMulti = False Then
                                inItemInMotion = True
                            End If
                        Case ObjectTypeKeys.シャットオフバルブ
                            inItemInMotion = True
                    End Select
                    If inItemInMotion = True Then
                        trInMotion.OutItems.Clear()
                        trInMotion.EndCapConnect = False
                        ecs.Add(ec)
                    End If
                End If
            End If
        Next
        For Each ec In ecs
            If ec.Shape IsNot Nothing Then
                _sdoPage.Shapes.Remove(ec.Shape, True)
            End If
            _EndCaps.Remove(ec)
        Next
    End Sub

    ''' <summary>
    ''' Removes control and power wiring, their text, decoration lines, circuit breakers and pull
    ''' boxes of one floor; the default floor key is 0. Each block first copies the matching items
    ''' into a local list and only then removes them, so the source list is not changed while it is
    ''' enumerated.
    ''' </summary>
    Public Sub ClearFloorObjects(Optional ByVal floorKey As Integer = 0)


        Dim controlWires As New List(Of ControlWire)
        For Each cw In _controlWires
            If cw.FloorKey = floorKey Then
                controlWires.Add(cw)
            End If
        Next
        For Each cw In controlWires
            If cw.Shape IsNot Nothing Then
                ' The shape is removed only if the page still holds it, but the item's Shape
                ' reference is cleared either way so it no longer points at a removed shape.
                If _sdoPage.Shapes.Contains(cw.Shape) Then
                    _sdoPage.Shapes.Remove(cw.Shape, True)
                End If
                cw.Shape = Nothing
            End If

            ' The item leaves its list even when it had no shape.
            _controlWires.Remove(cw)
        Next

        '----------------------------------------------------------------------
        Dim u1u2TextDataList As New List(Of U1U2TextData)
        For Each u1u2 In _u1u2TextDataList
            If u1u2.FloorKey = floorKey Then
                u1u2TextDataList.Add(u1u2)
            End If
        Next
        For Each u1u2 In u1u2TextDataList
            If u1u2.Shape IsNot Nothing Then
                If _sdoPage.Shapes.Contains(u1u2.Shape) Then
                    _sdoPage.Shapes.Remove(u1u2.Shape, True)
                End If
                u1u2.Shape = Nothing
            End If

            _u1u2TextDataList.Remove(u1u2)
        Next

        '----------------------------------------------------------------------
        Dim decorationLineDataList As New List(Of DecorationLineData)
        For Each line In _decorationLineDataList
            If line.FloorKey = floorKey Then
                decorationLineDataList.Add(line)
            End If
        Next
        For Each line In decorationLineDataList
            If line.Shape IsNot Nothing Then
                If _sdoPage.Shapes.Contains(line.Shape) Then
                    _sdoPage.Shapes.Remove(line.Shape, True)
                End If
                line.Shape = Nothing
            End If

            _decorationLineDataList.Remove(line)
        Next

        '----------------------------------------------------------------------
        Dim powerWires As New List(Of PowerWire)
        For Each cw In _powerWires
            If cw.FloorKey = floorKey Then
                powerWires.Add(cw)
            End If
        Next
        For Each cw In powerWires
            If cw.Shape IsNot Nothing Then
                If _sdoPage.Shapes.Contains(cw.Shape) Then
                    _sdoPage.Shapes.Remove(cw.Shape, True)
                End If
                cw.Shape = Nothing
            End If

            _powerWires.Remove(cw)
        Next

        '----------------------------------------------------------------------
        Dim circuitBreakerDataList As New List(Of CircuitBreakerData)
        For Each circuit In _circuitBreakerDataList
            If circuit.FloorKey = floorKey Then
                circuitBreakerDataList.Add(circuit)
            End If
        Next
        For Each circuit In circuitBreakerDataList
            If circuit.Shape IsNot Nothing Then
                If _sdoPage.Shapes.Contains(circuit.Shape) Then
                    _sdoPage.Shapes.Remove(circuit.Shape, True)
                End If
                circuit.Shape = Nothing
            End If

            _circuitBreakerDataList.Remove(circuit)
        Next

        '----------------------------------------------------------------------
        Dim powerSupplyTextDataList As New List(Of PowerSupplyTextData)
        For Each textItem In _powerSupplyTextDataList
            If textItem.FloorKey = floorKey Then
                powerSupplyTextDataList.Add(textItem)
            End If
        Next
        For Each textItem In powerSupplyTextDataList
            If textItem.Shape IsNot Nothing Then
                If _sdoPage.Shapes.Contains(textItem.Shape) Then
                    _sdoPage.Shapes.Remove(textItem.Shape, True)
                End If
                textItem.Shape = Nothing
            End If

            _powerSupplyTextDataList.Remove(textItem)
        Next

        '----------------------------------------------------------------------
        Dim powerDecorationLineDataList As New List(Of PowerDecorationLineData)
        For Each line In _powerDecorationLineDataList
            If line.FloorKey = floorKey Then
                powerDecorationLineDataList.Add(line)
            End If
        Next
        For Each line In powerDecorationLineDataList
            If line.Shape IsNot Nothing Then
                If _sdoPage.Shapes.Contains(line.Shape) Then
                    _sdoPage.Shapes.Remove(line.Shape, True)
                End If
                line.Shape = Nothing
            End If

            _powerDecorationLineDataList.Remove(line)
        Next

        '----------------------------------------------------------------------
        Dim pullBoxDataList As New List(Of PullBoxData)
        For Each pull In _pullBoxDataList
            If pull.FloorKey = floorKey Then
                pullBoxDataList.Add(pull)
            End If
        Next
        For Each pull In pullBoxDataList
            If pull.Shape IsNot Nothing Then
                If _sdoPage.Shapes.Contains(pull.Shape) Then
                    _sdoPage.Shapes.Remove(pull.Shape, True)
                End If
                pull.Shape = Nothing
            End If

            _pullBoxDataList.Remove(pull)
        Next
    End Sub

    ''' <summary>
    ''' A shutoff valve is dropped when it has no shape, no incoming item or no outgoing item.
    ''' </summary>
    Public Sub ClearIllegalShutoffValve()
        Dim illegalValves = From sv In _shutoffValves Where sv.Shape Is Nothing OrElse sv.InItems.Count = 0 OrElse sv.OutItems.Count = 0
        If illegalValves.Any Then
            ' The query is deferred, so its result is copied into svs before _shutoffValves is
            ' changed.
            Dim svs As New List(Of ShutoffValve)
            svs.AddRange(illegalValves)
            For Each sv In svs
                If sv.Shape IsNot Nothing Then
                    _sdoPage.Shapes.Remove(sv.Shape, True)
                End If
                ' A valve's name text is a Comment, so both its shape and its entry in _comments
                ' are removed.
                If sv.NameText IsNot Nothing Then
                    If sv.NameText.Shape IsNot Nothing Then
                        _sdoPage.Shapes.Remove(sv.NameText.Shape, True)
                    End If
                    _comments.Remove(sv.NameText)
                End If
                _shutoffValves.Remove(sv)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Takes any object and reads the floor key from a FlowSelector or a ShutoffValve; for other
    ''' types the key stays 0. Every shape on the resulting floor layer is removed, not only shapes
    ''' tied to this unit.
    ''' </summary>
    Public Sub RemoveBatteryIcon(ByVal unit As Object)

        Dim Floorkey = 0
        If TypeOf (unit) Is FlowSelector Then
            Floorkey = CType(unit, FlowSelector).FloorKey
        ElseIf TypeOf (unit) Is ShutoffValve Then
            Floorkey = CType(unit, ShutoffValve).FloorKey
            ' Only shutoff valves also lose the shapes on floor layer 3.
            Dim iconLayerKey = ConvertToFloorLayerKey(3, Floorkey)
            Dim shapes = (From s In SdoPage.Shapes.AsEnumerable Where s.LayerKey = iconLayerKey)
            If shapes.Any Then
                ' The query is evaluated again at each shapes(i). Counting down from the end keeps
                ' i on a shape still present: with three shapes, indices 2, 1 and 0 are removed in
                ' turn.
                For i As Integer = shapes.Count - 1 To 0 Step -1
                    SdoPage.Shapes.Remove(shapes(i), True)
                Next
            End If
        End If

        ' Every unit type, including the key-0 case, clears floor layer 120.
        Dim iconLayerKey2 = ConvertToFloorLayerKey(120, Floorkey)
        Dim shapes2 = (From s In SdoPage.Shapes.AsEnumerable Where s.LayerKey = iconLayerKey2)
        If shapes2.Any Then
            For i As Integer = shapes2.Count - 1 To 0 Step -1
                SdoPage.Shapes.Remove(shapes2(i), True)
            Next
        End If
    End Sub

End Class
