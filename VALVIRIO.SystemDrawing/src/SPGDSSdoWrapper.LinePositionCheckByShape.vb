' Decides whether a drag or drop of drawing shapes may go ahead by testing every polyline in the
' event against the equipment symbols of the active system, returning False to reject it and True
' to accept it. Each polyline's first and last vertices serve as its connection ends, and each of
' its segments is tested against the rectangles of outdoor units, indoor units, header joints,
' flow selectors and risers. For new lines only, branches, PMV kits, end caps, ball valves and
' page breaks are also tested. Under the FIT floor structure only items on the active floor count.
Imports Belnedex.DrawingObjects
Imports VALVIRIO.SystemDrawing.Model
Imports VALVIRIO.SystemDrawing.Model.GlobalModule


    Partial Public Class SPGDSSdoWrapper
        Inherits SdoWrapperBase

        ''' <summary>
        ''' Returns on the first conflict found, so later shapes and segments are never examined
        ''' once one segment is rejected. isNew makes the checks stricter: connection points that
        ''' already carry an incoming item or a connected tube reject only new lines, and the last
        ''' group of equipment is tested only for new lines.
        ''' </summary>
        Private Function LineShapePositionCheckByShape(e As SdoCancelShapesEventArgs, isNew As Boolean) As Boolean

            ' With FIT floors, equipment is filtered by floor key. If there is no active floor,
            ' the filter is switched off and equipment on every floor is tested. currentFIT stays
            ' 0 and is then never read.
            Dim isBlFIT As Boolean = _activeSystem.FloorStructure = FloorStructureKey.FIT
            Dim currentFIT As Integer = 0
            If isBlFIT Then
                If Not _activeSystem.ActiveFloor Is Nothing Then
                    currentFIT = _activeSystem.ActiveFloor.Key
                Else
                    isBlFIT = False
                End If
            End If


            ' Shapes that are not polylines are never tested and cannot cause a rejection.
            For Each Shape As SdoShape In e.ShapeList
                If TypeOf Shape Is SdoPolylineShape Then
                    Dim ptLine As SdoPolylineShape = Shape
                    'Lines
                    Dim ptLineA As SdoPoint = ptLine.Vertexes.Item(0)
                    ' Only the two outer vertices are compared with pins and function points.
                    ' Inner vertices never count as connections, although every segment is still
                    ' tested against the rectangles.
                    Dim ptLineB As SdoPoint = ptLine.Vertexes.Item(ptLine.Vertexes.Count - 1)
                    ' Each segment is checked on its own, so one segment crossing a symbol rejects
                    ' the whole operation even if the line's ends are properly connected
                    ' elsewhere.
                    For Each Line As SdoLine In ptLine.GetAllLineList
                        'Outdoors
                        Dim outdoor As OutdoorUnit = _activeSystem.OutdoorUnits.Typical
                        If _activeSystem.isLargePAC = True Then
                            For Each pacunit In _activeSystem.LargePACUnits.Values
                                ' The match depends only on the polyline's end vertices, so every
                                ' segment of the same polyline picks the same unit. Exit For
                                ' leaves only the group loop.
                                Dim cseq = From a In pacunit.Units Where a.Shape IsNot Nothing AndAlso (a.Shape.Pin.Identical(ptLineA) OrElse a.Shape.Pin.Identical(ptLineB))
                                If cseq.Any Then
                                    outdoor = cseq.First
                                    Exit For
                                End If
                            Next
                        End If
                        ' Hidden outdoor layers are skipped. A line ending on the outdoor pin is
                        ' accepted unless it is new and the main tube already connects at that
                        ' pin, which would give the pin a second line.
                        If Not outdoor Is Nothing AndAlso Not outdoor.Shape Is Nothing Then
                            If outdoor.Shape IsNot Nothing Then
                                'Check Main Line
                                If outdoor.Shape.Layer.Visible Then
                                    'Check In Line
                                    If (ptLineA.Identical(outdoor.Shape.Pin) OrElse ptLineB.Identical(outdoor.Shape.Pin)) Then
                                        'Identical Shape's Pin And Line's Point ' can't access to FunctionPoint
                                        If isNew AndAlso _activeSystem.MainTube IsNot Nothing AndAlso _activeSystem.MainTube.CheckConnection(outdoor.Shape.Pin) Then
                                            ' Rejecting here stops all further checks. A moved,
                                            ' not new, line ending on the pin is always allowed
                                            ' through this branch.
                                            Return False
                                        End If
                                    Else
                                        ' A line not ending on the pin may still end on a function
                                        ' point. Function points are consulted only when the shape
                                        ' has at least two; with fewer, any segment inside the
                                        ' rectangle rejects.
                                        Dim isNext = False
                                        'Check Function Point Identical
                                        If outdoor.Shape.FunctionPoints.Count >= 2 Then
                                            For Each functionPoint As SdoFunctionPoint In outdoor.Shape.FunctionPoints
                                                If ptLineA.Identical(functionPoint.Location) OrElse ptLineB.Identical(functionPoint.Location) Then
                                                    isNext = True
                                                    Exit For
                                                End If
                                            Next
                                        End If
                                        ' Only when neither end is on a function point is the
                                        ' segment tested against the symbol's rectangle. A segment
                                        ' touching the box but ending on a function point is
                                        ' allowed.
                                        If isNext = False Then
                                            'Check Line Inside Shape
                                            'Identical FunctionPoint
                                            If SdoTools.LineInRect(outdoor.Shape.RectRegion, Line.P1, Line.P2) Then
                                                Return False
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        End If
                        'Indoorunit
                        For Each indoor As IndoorUnit In _activeSystem.IndoorUnits
                            ' The same floor filter recurs for every equipment list below. When
                            ' isBlFIT is False, every item counts as on the floor.
                            Dim isin As Boolean = True
                            If isBlFIT Then
                                isin = indoor.FloorKey = currentFIT
                            End If
                            ' Indoor units without a shape or on a hidden layer never block a
                            ' line.
                            If isin AndAlso Not indoor.Shape Is Nothing Then
                                If indoor.Shape.Layer.Visible Then
                                    ' In large PAC systems the indoor pin gives no exemption: only
                                    ' ends on function points avoid the rectangle test.
                                    If _activeSystem.isLargePAC Then
                                        'large Only Check From FunctionPoint To FunctionPoint
                                        Dim isNext = False
                                        'Check Function Point Identical
                                        For Each functionPoint As SdoFunctionPoint In indoor.Shape.FunctionPoints
                                            If ptLineA.Identical(functionPoint.Location) OrElse ptLineB.Identical(functionPoint.Location) Then
                                                isNext = True
                                                Exit For
                                            End If
                                        Next
                                        ' For example, a segment whose ends lie on no function
                                        ' point but whose path enters the indoor rectangle is
                                        ' rejected here.
                                        If isNext = False Then
                                            'Check Line Inside Shape
                                            'Identical FunctionPoint
                                            If SdoTools.LineInRect(indoor.Shape.RectRegion, Line.P1, Line.P2) Then
                                                Return False
                                            End If
                                        End If
                                    ElseIf (ptLineA.Identical(indoor.Shape.Pin) OrElse ptLineB.Identical(indoor.Shape.Pin)) Then
                                        'Identical
                                        If isNew AndAlso indoor.InItems.Count > 0 Then
                                            ' Outside large PAC, a line ending on the indoor pin
                                            ' is refused only when new and the unit already has
                                            ' incoming items. This keeps a second feed from
                                            ' attaching, while moving an existing line onto the
                                            ' pin stays allowed.
                                            Return False
                                        End If
                                    Else
                                        'Check Line Inside Shape
                                        If SdoTools.LineInRect(indoor.Shape.RectRegion, Line.P1, Line.P2) Then
                                            ' A line that does not end on the pin must stay
                                            ' outside the indoor rectangle entirely.
                                            Return False
                                        End If
                                    End If
                                End If
                            End If
                        Next
                        'Headerjoint
                        For Each joint As HeaderJoint In _activeSystem.HeaderJoints
                            Dim isin As Boolean = True
                            If isBlFIT Then
                                isin = joint.FloorKey = currentFIT
                            End If
                            If isin AndAlso Not joint.Shape Is Nothing Then
                                If joint.Shape.Layer.Visible Then
                                    'Current HeaderJoint's FunctionPoint Identical Line Point
                                    Dim isFunctionPoint = False
                                    ' Function point indexes map onto HeaderJointFunctionPointKeys
                                    ' by position. The first index matching either line end
                                    ' decides the case, and later points are not looked at.
                                    Dim isFunctionPointTube = False
                                    ' functionp is read only when isFunctionPointTube is True, and
                                    ' in that case one of the two assignments below always sets
                                    ' it, so the (0,0) start value is never used.
                                    Dim functionp As New SdoPoint(0, 0)
                                    For i As Integer = 0 To joint.Shape.FunctionPoints.Count - 1
                                        If joint.Shape.FunctionPoints(i).Location.Identical(ptLineA) OrElse joint.Shape.FunctionPoints(i).Location.Identical(ptLineB) Then
                                            Select Case CType(i, HeaderJointFunctionPointKeys)
                                                Case HeaderJointFunctionPointKeys.In, HeaderJointFunctionPointKeys.Out
                                                    'in Out Check
                                                    isFunctionPoint = True
                                                    Exit For
                                                ' Any key other than In or Out is treated as a tube
                                                ' outlet. If both ends meet the same point, ptLineB
                                                ' wins because it is assigned last.
                                                Case Else
                                                    isFunctionPointTube = True
                                                    If joint.Shape.FunctionPoints(i).Location.Identical(ptLineA) Then
                                                        functionp = ptLineA
                                                    End If
                                                    If joint.Shape.FunctionPoints(i).Location.Identical(ptLineB) Then
                                                        functionp = ptLineB
                                                    End If
                                                    Exit For
                                            End Select
                                        End If
                                    Next
                                    If isFunctionPoint Then
                                        'Identical Shape's Pin And Line's Point ' can't access to FunctionPoint
                                        If isNew AndAlso joint.InItems.Count > 0 Then
                                            ' Ending on the In or Out point of a joint that
                                            ' already has incoming items rejects only new lines,
                                            ' mirroring the indoor pin rule.
                                            Return False
                                        End If
                                    ElseIf isFunctionPointTube Then
                                        ' For a tube outlet, a new line is refused if any outgoing
                                        ' tube of the joint that has a shape already connects at
                                        ' that exact outlet point. Out items that are not tubes
                                        ' are ignored.
                                        If isNew Then
                                            For Each obje In joint.OutItems
                                                If GetObjectType(obje) = ObjectTypeKeys.配管 Then
                                                    Dim tubeItem As Tube = obje
                                                    If tubeItem.Shape IsNot Nothing Then
                                                        If tubeItem.CheckConnection(functionp) Then
                                                            Return False
                                                        End If
                                                    End If
                                                End If
                                            Next
                                        End If
                                    Else
                                        'Check Line Inside Shape
                                        If SdoTools.LineInRect(joint.Shape.RectRegion, Line.P1, Line.P2) Then
                                            ' A line touching no function point must not pass
                                            ' through the joint's rectangle.
                                            Return False
                                        End If
                                    End If
                                End If
                            End If
                        Next
                        'FlowSelector
                        For Each FlowSelector As FlowSelector In _activeSystem.FlowSelectors
                            Dim isin As Boolean = True
                            If isBlFIT Then
                                isin = FlowSelector.FloorKey = currentFIT
                            End If
                            ' Flow selectors without a master are never tested, because IsMulti
                            ' cannot be read for them.
                            If isin AndAlso Not FlowSelector.Shape Is Nothing AndAlso Not FlowSelector.Master Is Nothing Then
                                If FlowSelector.Shape.Layer.Visible Then
                                    ' Multi selectors follow the same three cases as header
                                    ' joints, using FlowSelectorFunctionPointKeys for the
                                    ' positional index.
                                    If FlowSelector.Master.IsMulti = True Then
                                        ' Multi  Selector
                                        'Current Selector's FunctionPoint Identical Line Point
                                        Dim isFunctionPoint = False
                                        Dim isFunctionPointTube = False
                                        Dim functionp As New SdoPoint(0, 0)
                                        For i As Integer = 0 To FlowSelector.Shape.FunctionPoints.Count - 1
                                            If FlowSelector.Shape.FunctionPoints(i).Location.Identical(ptLineA) OrElse FlowSelector.Shape.FunctionPoints(i).Location.Identical(ptLineB) Then
                                                Select Case CType(i, FlowSelectorFunctionPointKeys)
                                                    Case FlowSelectorFunctionPointKeys.In, FlowSelectorFunctionPointKeys.Out
                                                        isFunctionPoint = True
                                                        Exit For
                                                    Case Else
                                                        isFunctionPointTube = True
                                                        If FlowSelector.Shape.FunctionPoints(i).Location.Identical(ptLineA) Then
                                                            functionp = ptLineA
                                                        End If
                                                        If FlowSelector.Shape.FunctionPoints(i).Location.Identical(ptLineB) Then
                                                            functionp = ptLineB
                                                        End If
                                                        Exit For
                                                End Select
                                            End If
                                        Next
                                        If isFunctionPoint Then
                                            'Identical Shape's Pin And Line's Point ' can't access to FunctionPoint
                                            If isNew AndAlso FlowSelector.InItems.Count > 0 Then
                                                Return False
                                            End If
                                        ElseIf isFunctionPointTube Then
                                            If isNew Then
                                                For Each obje In FlowSelector.OutItems
                                                    If GetObjectType(obje) = ObjectTypeKeys.配管 Then
                                                        Dim tubeItem As Tube = obje
                                                        If tubeItem.Shape IsNot Nothing Then
                                                            If tubeItem.CheckConnection(functionp) Then
                                                                Return False
                                                            End If
                                                        End If
                                                    End If
                                                Next
                                            End If
                                        Else
                                            'Check Line Inside Shape
                                            If SdoTools.LineInRect(FlowSelector.Shape.RectRegion, Line.P1, Line.P2) Then
                                                Return False
                                            End If
                                        End If
                                    ElseIf isNew AndAlso SdoTools.LineInRect(FlowSelector.Shape.RectRegion, Line.P1, Line.P2) Then
                                        ' Single selectors are checked only for new lines. A
                                        ' segment inside the rectangle is allowed only when one of
                                        ' its own endpoints, after GetCorrectedPoint, equals the
                                        ' pin. This uses the segment ends Line.P1 and Line.P2, not
                                        ' the polyline's outer vertices.
                                        If Not FlowSelector.Shape.Pin.Identical(GetCorrectedPoint(Line.P1, Nothing)) AndAlso Not FlowSelector.Shape.Pin.Identical(GetCorrectedPoint(Line.P2, Nothing)) Then
                                            Return False
                                        End If
                                    End If
                                End If
                            End If
                        Next
                        'Riser
                        For Each Riser As Riser In _activeSystem.Risers
                            Dim isin As Boolean = True
                            If isBlFIT Then
                                isin = Riser.FloorKey = currentFIT
                            End If
                            If isin AndAlso Not Riser.Shape Is Nothing Then
                                If Riser.Shape.Layer.Visible Then
                                    ' Risers have no function-point handling. A line ending on the
                                    ' riser pin is always accepted, new or not, and any other line
                                    ' must keep every segment out of the riser rectangle.
                                    If Not (ptLineA.Identical(Riser.Shape.Pin) OrElse ptLineB.Identical(Riser.Shape.Pin)) Then
                                        'Identical Shape's Pin And Line's Point ' can't access to FunctionPoint
                                        'Check Line Inside Shape
                                        If SdoTools.LineInRect(Riser.Shape.RectRegion, Line.P1, Line.P2) Then
                                            Return False
                                        End If
                                    End If
                                End If
                            End If
                        Next
                        ' The remaining equipment is tested only for new lines. None of it offers
                        ' a pin or function point exemption, so any new segment inside such a
                        ' rectangle rejects the operation.
                        If isNew Then
                            'LC,RAC dont check
                            If _activeSystem.IsLC = False AndAlso _activeSystem.IsRAC = False Then
                                ' Branches are skipped entirely in LC and RAC systems, so there
                                ' new lines may cross branch symbols. The other lists below are
                                ' still tested.
                                For Each branchItem As Branch In _activeSystem.Branches
                                    Dim isin As Boolean = True
                                    If isBlFIT Then
                                        isin = branchItem.FloorKey = currentFIT
                                    End If
                                    If isin AndAlso Not branchItem.Shape Is Nothing AndAlso _
                                        branchItem.Shape.Layer.Visible Then
                                        'Check Connection '
                                        If SdoTools.LineInRect(branchItem.Shape.RectRegion, Line.P1, Line.P2) Then
                                            Return False
                                        End If
                                    End If

                                Next
                            End If
                            'PmvKit
                            For Each pmvKitItem As PmvKit In _activeSystem.PMVKits
                                Dim isin As Boolean = True
                                If isBlFIT Then
                                    isin = pmvKitItem.FloorKey = currentFIT
                                End If
                                If isin AndAlso Not pmvKitItem.Shape Is Nothing AndAlso _
                                    pmvKitItem.Shape.Layer.Visible Then
                                    'Check Connection
                                    If SdoTools.LineInRect(pmvKitItem.Shape.RectRegion, Line.P1, Line.P2) Then
                                        Return False
                                    End If
                                End If
                            Next
                            'EndCaps
                            For Each endCapItem As EndCap In _activeSystem.EndCaps
                                Dim isin As Boolean = True
                                If isBlFIT Then
                                    isin = endCapItem.FloorKey = currentFIT
                                End If
                                If isin AndAlso Not endCapItem.Shape Is Nothing AndAlso _
                                    endCapItem.Shape.Layer.Visible Then
                                    'Check Connection
                                    If SdoTools.LineInRect(endCapItem.Shape.RectRegion, Line.P1, Line.P2) Then
                                        Return False
                                    End If
                                End If
                            Next
                            ' Ball valves follow the same floor, visibility and rectangle rule as
                            ' the lists before them.
                            For Each valve In _activeSystem.BallValves
                                Dim isin As Boolean = True
                                If isBlFIT Then
                                    isin = valve.FloorKey = currentFIT
                                End If
                                If isin AndAlso Not valve.Shape Is Nothing AndAlso _
                                    valve.Shape.Layer.Visible Then
                                    'Check Connection
                                    If SdoTools.LineInRect(valve.Shape.RectRegion, Line.P1, Line.P2) Then
                                        Return False
                                    End If
                                End If
                            Next

                            ' Page break symbols also block new lines that pass through them.
                            For Each pageBreakItem In _activeSystem.PageBreaks
                                Dim isin As Boolean = True
                                If isBlFIT Then
                                    isin = pageBreakItem.FloorKey = currentFIT
                                End If
                                If isin AndAlso Not pageBreakItem.Shape Is Nothing AndAlso _
                                    pageBreakItem.Shape.Layer.Visible Then
                                    'Check Connection
                                    If SdoTools.LineInRect(pageBreakItem.Shape.RectRegion, Line.P1, Line.P2) Then
                                        Return False
                                    End If
                                End If
                            Next
                        End If
                    Next
                End If
            Next

            ' Reached only when no segment of any polyline triggered a rejection, including when
            ' the event holds no polylines at all.
            Return True

        End Function

    End Class

