' Builds the ordered point lists used to draw a wire from a shape pin in a detail view, and works
' out which way that wire leaves the pin. The public power-wire entry takes the PowerWireList wire
' whose nearer endpoint lies closest to AfterPin and hands it to the private pin-list builder. It
' then reads the resulting points by index to choose a WireDirection. The power and control
' builders share one layout: the shape pin comes first, then either the shared joint and the two
' free ends of a joined wire pair, or a single wire's endpoints, nearest first. The helpers read
' the PowerWireList and ControlWireList members to find the wire reaching highest in Y, the wire
' nearest AfterPin, or the first other wire that shares an endpoint with a given one.
Imports C1.Win.C1FlexGrid
Imports Belnedex.DrawingObjects

Partial Public Class CadDataExportDrawingPage

    ''' <summary>
    ''' Has the same names and integer values as WireDirection, so a value converted through its
    ''' integer keeps its meaning.
    ''' </summary>
    Public Enum PipeDirection
        Disconnected = 0
        Up = 1
        Down = 2
        Left = 3
        Right = 4
        Slanting = 5
    End Enum

    ''' <summary>
    ''' Returned by GetDrawFlexAirDetailPowerWirePinList. Disconnected (0) also covers "no wire
    ''' found" and "both pins coincide". The code shown never yields Slanting, because slanted wires
    ''' are reported as Up or Down.
    ''' </summary>
    Public Enum WireDirection
        Disconnected = 0
        Up = 1
        Down = 2
        Left = 3
        Right = 4
        Slanting = 5
    End Enum

    ''' <summary>
    ''' The keys run from none = -1 to 4. The literals 01 to 04 are plain decimal integers, so the
    ''' leading zero changes nothing.
    ''' </summary>
    Private Enum WireTypeKeys
        none = -1
        二本 = 01
        三本 = 02
        四本 = 03
        五本 = 04
    End Enum

    Partial Public Class DrawDetailData

        ''' <summary>
        ''' Returns the direction in which the power wire nearest AfterPin leaves iuShapePin, and
        ''' fills pinList (and wireList, if given) with the points and wire used. The index reads
        ''' below assume pinList is non-null and empty on entry, so that the first three entries are
        ''' the ones appended here.
        ''' </summary>
        Public Function GetDrawFlexAirDetailPowerWirePinList(ByVal iuShapePin As SdoPoint, ByVal pinList As List(Of SdoPoint), Optional wireList As List(Of PowerWire) = Nothing) As WireDirection

            ' With no power wires there is nothing to trace, so the method returns Disconnected
            ' before any list is touched.
            If PowerWireList Is Nothing OrElse
                PowerWireList.Count <= 0 Then
                Return WireDirection.Disconnected
            End If

            Dim nearWire As PowerWire

            ' The wire is chosen by distance to AfterPin, not to iuShapePin. iuShapePin only
            ' decides the endpoint order inside pinList.
            nearWire = GetNearPositionPowerWire()
            If nearWire Is Nothing Then
                Return WireDirection.Disconnected
            End If

            ' A list is needed even when the caller wants no wires back, because its Count selects
            ' the classification branch below.
            If wireList Is Nothing Then
                wireList = New List(Of PowerWire)
            End If

            ' Passing Nothing as the second wire forces the single-wire path. pinList gains
            ' iuShapePin, then the endpoint nearer iuShapePin, then the other endpoint, and
            ' wireList gains nearWire. So pinList(1) is the near end and pinList(2) the far end.
            GetDrawFlexAirDetailPowerWirePinList(iuShapePin, nearWire, Nothing, pinList, wireList)
            Dim result As WireDirection = WireDirection.Disconnected
            ' Count includes any wires the caller already put in wireList, so one wire added to an
            ' empty list gives 1.
            If wireList.Count = 1 Then
                ' Vertical wire: the result is Up when the far end has the larger Y, so Y grows
                ' upward in this model. Example: near (0,0), far (0,10) gives Up. Identical
                ' endpoints match neither test and leave Disconnected.
                If pinList(1).X = pinList(2).X Then
                    If pinList(1).Y < pinList(2).Y Then
                        result = WireDirection.Up
                    ElseIf pinList(1).Y > pinList(2).Y Then
                        result = WireDirection.Down
                    End If
                ElseIf pinList(1).Y = pinList(2).Y Then
                    If pinList(1).X < pinList(2).X Then
                        result = WireDirection.Right
                    ElseIf pinList(1).X > pinList(2).X Then
                        result = WireDirection.Left
                    End If
                Else
                    ' Slanted wire: only the vertical component counts, so near (0,0), far (4,-2)
                    ' gives Down rather than Slanting. Equal Y cannot reach here, because that
                    ' case was caught as horizontal.
                    If pinList(1).Y < pinList(2).Y Then
                        result = WireDirection.Up
                    ElseIf pinList(1).Y > pinList(2).Y Then
                        result = WireDirection.Down
                    End If
                End If
            ElseIf wireList.Count = 2 Then
                ' Example: pins 1, 2 and 3 at (0,0), (0,5) and (8,5). The second leg is horizontal
                ' at Y 5, and 0 < 5, so the result is Up.
                If pinList(2).Y = pinList(3).Y Then
                    If pinList(1).Y < pinList(2).Y Then
                        result = WireDirection.Up
                    ElseIf pinList(1).Y > pinList(2).Y Then
                        result = WireDirection.Down
                    End If
                ElseIf pinList(2).X = pinList(3).X Then
                    If pinList(1).X < pinList(2).X Then
                        result = WireDirection.Right
                    ElseIf pinList(1).X > pinList(2).X Then
                        result = WireDirection.Left
                    End If
                Else
                    ' When neither leg test applies, the first leg is again classified by Y alone,
                    ' as in the single-wire case.
                    If pinList(1).Y < pinList(2).Y Then
                        result = WireDirection.Up
                    ElseIf pinList(1).Y > pinList(2).Y Then
                        result = WireDirection.Down
                    End If
                End If
            End If

            Return result
        End Function

        ''' <summary>
        ''' Returns the control wire whose higher endpoint has the largest Y, or Nothing for an
        ''' empty list. The first wire seeds maxY, so the starting 0 never beats negative
        ''' coordinates. Ties keep the earlier wire, because only a strictly larger Y replaces it.
        ''' </summary>
        Private Function GetHighPositionControlWire() As ControlWire
            Dim result As ControlWire = Nothing
            Dim maxY As Double = 0

            For Each wire As ControlWire In ControlWireList
                Dim y As Double = If(wire.CadPin1.Y > wire.CadPin2.Y, wire.CadPin1.Y, wire.CadPin2.Y)
                If result Is Nothing Then
                    result = wire
                    maxY = y
                ElseIf y > maxY Then
                    result = wire
                    maxY = y
                End If
            Next

            Return result
        End Function

        ''' <summary>
        ''' Returns the first other wire in ControlWireList that shares any endpoint with targetWire
        ''' according to Identical, or Nothing if there is none. IsNot compares references, so only
        ''' the target object itself is skipped; a separate wire with the same coordinates still
        ''' matches.
        ''' </summary>
        Private Function GetPairControlWire(ByVal targetWire As ControlWire) As ControlWire
            Dim result As ControlWire = Nothing

            For Each wire As ControlWire In ControlWireList
                If wire IsNot targetWire Then
                    If targetWire.CadPin1.Identical(wire.CadPin1) OrElse
                        targetWire.CadPin1.Identical(wire.CadPin2) OrElse
                        targetWire.CadPin2.Identical(wire.CadPin1) OrElse
                        targetWire.CadPin2.Identical(wire.CadPin2) Then
                        result = wire
                        Exit For
                    End If
                End If
            Next

            Return result
        End Function

        ''' <summary>
        ''' Appends drawing points for wire1, and optionally a joined wire2, to pinList, with
        ''' iuShapePin always first. When wireList is given, the wires are added in the same order
        ''' as their points. A Nothing pinList makes the call do nothing; otherwise wire1 must be
        ''' set.
        ''' </summary>
        Private Sub GetDrawFlexAirDetailControlWirePinList(ByVal iuShapePin As SdoPoint, ByVal wire1 As ControlWire, ByVal wire2 As ControlWire, ByVal pinList As List(Of SdoPoint), Optional ByVal wireList As List(Of ControlWire) = Nothing)
            If pinList Is Nothing Then
                Return
            End If

            pinList.Add(iuShapePin)

            ' The four endpoint pairings are tried in a fixed order (1-1, 2-1, 1-2, 2-2), and the
            ' first Identical match wins. A wire2 that shares no endpoint with wire1 is ignored
            ' and falls through to the single-wire path below.
            If wire2 IsNot Nothing Then
                ' Joined pair layout: shape pin, shared joint, then the two free ends sorted by X,
                ' with equal X sorted by Y. Example: joint (0,0), wire1 free end (5,0), wire2 free
                ' end (0,5) gives [pin, (0,0), (0,5), (5,0)] and wires [wire2, wire1].
                If wire1.CadPin1.Identical(wire2.CadPin1) Then
                    pinList.Add(wire1.CadPin1)
                    If wire1.CadPin2.X < wire2.CadPin2.X Then
                        pinList.Add(wire1.CadPin2)
                        pinList.Add(wire2.CadPin2)
                        If wireList IsNot Nothing Then
                            wireList.Add(wire1)
                            wireList.Add(wire2)
                        End If
                    ElseIf wire1.CadPin2.X > wire2.CadPin2.X Then
                        pinList.Add(wire2.CadPin2)
                        pinList.Add(wire1.CadPin2)
                        If wireList IsNot Nothing Then
                            wireList.Add(wire2)
                            wireList.Add(wire1)
                        End If
                    ElseIf wire1.CadPin2.Y < wire2.CadPin2.Y Then
                        pinList.Add(wire1.CadPin2)
                        pinList.Add(wire2.CadPin2)
                        If wireList IsNot Nothing Then
                            wireList.Add(wire1)
                            wireList.Add(wire2)
                        End If
                    Else
                        ' Reached when the free ends have equal X and wire1's Y is not smaller, so
                        ' coincident free ends put wire2 first.
                        pinList.Add(wire2.CadPin2)
                        pinList.Add(wire1.CadPin2)
                        If wireList IsNot Nothing Then
                            wireList.Add(wire2)
                            wireList.Add(wire1)
                        End If
                    End If
                    Return
                ElseIf wire1.CadPin2.Identical(wire2.CadPin1) Then
                    ' Here the joint is wire1's CadPin2, so wire1's free end is its CadPin1; the
                    ' X-then-Y sort is the same as above.
                    pinList.Add(wire1.CadPin2)
                    If wire1.CadPin1.X < wire2.CadPin2.X Then
                        pinList.Add(wire1.CadPin1)
                        pinList.Add(wire2.CadPin2)
                        If wireList IsNot Nothing Then
                            wireList.Add(wire1)
                            wireList.Add(wire2)
                        End If
                    ElseIf wire1.CadPin1.X > wire2.CadPin2.X Then
                        pinList.Add(wire2.CadPin2)
                        pinList.Add(wire1.CadPin1)
                        If wireList IsNot Nothing Then
                            wireList.Add(wire2)
                            wireList.Add(wire1)
                        End If
                    ElseIf wire1.CadPin1.Y < wire2.CadPin2.Y Then
                        pinList.Add(wire1.CadPin1)
                        pinList.Add(wire2.CadPin2)
                        If wireList IsNot Nothing Then
                            wireList.Add(wire1)
                            wireList.Add(wire2)
                        End If
                    Else
                        pinList.Add(wire2.CadPin2)
                        pinList.Add(wire1.CadPin1)
                        If wireList IsNot Nothing Then
                            wireList.Add(wire2)
                            wireList.Add(wire1)
                        End If
                    End If
                    Return
                ElseIf wire1.CadPin1.Identical(wire2.CadPin2) Then
                    ' Here the joint is wire1's CadPin1 and wire2's CadPin2, so the free ends
                    ' compared are wire1.CadPin2 and wire2.CadPin1.
                    pinList.Add(wire1.CadPin1)
                    If wire1.CadPin2.X < wire2.CadPin1.X Then
                        pinList.Add(wire1.CadPin2)
                        pinList.Add(wire2.CadPin1)
                        If wireList IsNot Nothing Then
                            wireList.Add(wire1)
                            wireList.Add(wire2)
                        End If
                    ElseIf wire1.CadPin2.X > wire2.CadPin1.X Then
                        pinList.Add(wire2.CadPin1)
                        pinList.Add(wire1.CadPin2)
                        If wireList IsNot Nothing Then
                            wireList.Add(wire2)
                            wireList.Add(wire1)
                        End If
                    ElseIf wire1.CadPin2.Y < wire2.CadPin1.Y Then
                        pinList.Add(wire1.CadPin2)
                        pinList.Add(wire2.CadPin1)
                        If wireList IsNot Nothing Then
                            wireList.Add(wire1)
                            wireList.Add(wire2)
                        End If
                    Else
                        pinList.Add(wire2.CadPin1)
                        pinList.Add(wire1.CadPin2)
                        If wireList IsNot Nothing Then
                            wireList.Add(wire2)
                            wireList.Add(wire1)
                        End If
                    End If
                    Return
                ElseIf wire1.CadPin2.Identical(wire2.CadPin2) Then
                    ' Both wires meet at their CadPin2, so their CadPin1 ends are sorted.
                    pinList.Add(wire1.CadPin2)
                    If wire1.CadPin1.X < wire2.CadPin1.X Then
                        pinList.Add(wire1.CadPin1)
                        pinList.Add(wire2.CadPin1)
                        If wireList IsNot Nothing Then
                            wireList.Add(wire1)
                            wireList.Add(wire2)
                        End If
                    ElseIf wire1.CadPin1.X > wire2.CadPin1.X Then
                        pinList.Add(wire2.CadPin1)
                        pinList.Add(wire1.CadPin1)
                        If wireList IsNot Nothing Then
                            wireList.Add(wire2)
                            wireList.Add(wire1)
                        End If
                    ElseIf wire1.CadPin1.Y < wire2.CadPin1.Y Then
                        pinList.Add(wire1.CadPin1)
                        pinList.Add(wire2.CadPin1)
                        If wireList IsNot Nothing Then
                            wireList.Add(wire1)
                            wireList.Add(wire2)
                        End If
                    Else
                        pinList.Add(wire2.CadPin1)
                        pinList.Add(wire1.CadPin1)
                        If wireList IsNot Nothing Then
                            wireList.Add(wire2)
                            wireList.Add(wire1)
                        End If
                    End If
                    Return
                End If
            End If

            ' Single wire: endpoints are ordered nearest to iuShapePin first, by comparing
            ' GetDistanceSquare values. On a tie CadPin2 comes first. Example: pin (0,0), ends
            ' (3,4) and (1,1) give [pin, (1,1), (3,4)].
            Dim distance1 As Double = CadDataExportDrawingPage.GetDistanceSquare(iuShapePin, wire1.CadPin1)
            Dim distance2 As Double = CadDataExportDrawingPage.GetDistanceSquare(iuShapePin, wire1.CadPin2)
            If distance1 < distance2 Then
                pinList.Add(wire1.CadPin1)
                pinList.Add(wire1.CadPin2)
            Else
                pinList.Add(wire1.CadPin2)
                pinList.Add(wire1.CadPin1)
            End If
            If wireList IsNot Nothing Then
                wireList.Add(wire1)
            End If
        End Sub

        ''' <summary>
        ''' Power-wire twin of GetHighPositionControlWire, with the same rules: it returns the wire
        ''' whose higher endpoint has the largest Y, Nothing when empty, and the earliest wire on
        ''' ties.
        ''' </summary>
        Private Function GetHighPositionPowerWire() As PowerWire
            Dim result As PowerWire = Nothing
            Dim maxY As Double = 0

            For Each wire As PowerWire In PowerWireList
                Dim y As Double = If(wire.CadPin1.Y > wire.CadPin2.Y, wire.CadPin1.Y, wire.CadPin2.Y)
                If result Is Nothing Then
                    result = wire
                    maxY = y
                ElseIf y > maxY Then
                    result = wire
                    maxY = y
                End If
            Next

            Return result
        End Function

        ''' <summary>
        ''' Picks the power wire whose nearer endpoint is closest to AfterPin; an empty list gives
        ''' Nothing. For each wire the smaller of its two endpoint distances is compared, and
        ''' CadPin2 counts as the near end when both are equal. Ties between wires go to the wire
        ''' whose far endpoint has the larger Y; a further tie keeps the earlier wire.
        ''' </summary>
        Private Function GetNearPositionPowerWire() As PowerWire
            Dim result As PowerWire = Nothing
            Dim distance As Double = 0
            Dim nearPin As SdoPoint = Nothing
            Dim farPin As SdoPoint = Nothing
            Dim minDistance As Double = 0
            Dim minNearPin As SdoPoint
            Dim minFarPin As SdoPoint = Nothing

            For Each wire As PowerWire In PowerWireList
                Dim distance1 As Double = CadDataExportDrawingPage.GetDistanceSquare(AfterPin, wire.CadPin1)
                Dim distance2 As Double = CadDataExportDrawingPage.GetDistanceSquare(AfterPin, wire.CadPin2)
                ' The first wire seeds the minimum and its far pin, so the starting zeroes never
                ' take part in a comparison.
                If result Is Nothing Then
                    result = wire
                    If distance1 < distance2 Then
                        minDistance = distance1
                        minNearPin = wire.CadPin1
                        minFarPin = wire.CadPin2
                    Else
                        minDistance = distance2
                        minNearPin = wire.CadPin2
                        minFarPin = wire.CadPin1
                    End If
                Else
                    If distance1 < distance2 Then
                        distance = distance1
                        nearPin = wire.CadPin1
                        farPin = wire.CadPin2
                    Else
                        distance = distance2
                        nearPin = wire.CadPin2
                        farPin = wire.CadPin1
                    End If
                    ' A strictly smaller near distance always wins, whatever the far pin's height.
                    If distance < minDistance Then
                        result = wire
                        minDistance = distance
                        minFarPin = farPin
                    ElseIf distance = minDistance AndAlso farPin.Y > minFarPin.Y Then
                        result = wire
                        minDistance = distance
                        minFarPin = farPin
                    End If
                End If
            Next

            Return result
        End Function

        ''' <summary>
        ''' Power-wire twin of GetPairControlWire: it returns the first other wire, by reference,
        ''' that shares an endpoint with targetWire via Identical, or Nothing.
        ''' </summary>
        Private Function GetPairPowerWire(ByVal targetWire As PowerWire) As PowerWire
            Dim result As PowerWire = Nothing

            For Each wire As PowerWire In PowerWireList
                If wire IsNot targetWire Then
                    If targetWire.CadPin1.Identical(wire.CadPin1) OrElse
                        targetWire.CadPin1.Identical(wire.CadPin2) OrElse
                        targetWire.CadPin2.Identical(wire.CadPin1) OrElse
                        targetWire.CadPin2.Identical(wire.CadPin2) Then
                        result = wire
                        Exit For
                    End If
                End If
            Next

            Return result
        End Function

        ''' <summary>
        ''' Power-wire twin of the control pin-list builder, with the same layout and ordering
        ''' rules. The public method calls it with wire2 set to Nothing, so only the single-wire
        ''' path at the end is used there.
        ''' </summary>
        Private Sub GetDrawFlexAirDetailPowerWirePinList(ByVal iuShapePin As SdoPoint, ByVal wire1 As PowerWire, ByVal wire2 As PowerWire, ByVal pinList As List(Of SdoPoint), Optional ByVal wireList As List(Of PowerWire) = Nothing)
            If pinList Is Nothing Then
                Return
            End If

            pinList.Add(iuShapePin)

            ' The pairings are checked in the order 1-1, 2-1, 1-2, 2-2. A wire2 with no shared
            ' endpoint falls through to the single-wire ordering.
            If wire2 IsNot Nothing Then
                ' Shared CadPin1: the free CadPin2 ends are sorted by X, then by Y, and equal ends
                ' put wire2 first.
                If wire1.CadPin1.Identical(wire2.CadPin1) Then
                    pinList.Add(wire1.CadPin1)
                    If wire1.CadPin2.X < wire2.CadPin2.X Then
                        pinList.Add(wire1.CadPin2)
                        pinList.Add(wire2.CadPin2)
                        If wireList IsNot Nothing Then
                            wireList.Add(wire1)
                            wireList.Add(wire2)
                        End If
                    ElseIf wire1.CadPin2.X > wire2.CadPin2.X Then
                        pinList.Add(wire2.CadPin2)
                        pinList.Add(wire1.CadPin2)
                        If wireList IsNot Nothing Then
                            wireList.Add(wire2)
                            wireList.Add(wire1)
                        End If
                    ElseIf wire1.CadPin2.Y < wire2.CadPin2.Y Then
                        pinList.Add(wire1.CadPin2)
                        pinList.Add(wire2.CadPin2)
                        If wireList IsNot Nothing Then
                            wireList.Add(wire1)
                            wireList.Add(wire2)
                        End If
                    Else
                        pinList.Add(wire2.CadPin2)
                        pinList.Add(wire1.CadPin2)
                        If wireList IsNot Nothing Then
                            wireList.Add(wire2)
                            wireList.Add(wire1)
                        End If
                    End If
                    Return
                ElseIf wire1.CadPin2.Identical(wire2.CadPin1) Then
                    pinList.Add(wire1.CadPin2)
                    If wire1.CadPin1.X < wire2.CadPin2.X Then
                        pinList.Add(wire1.CadPin1)
                        pinList.Add(wire2.CadPin2)
                        If wireList IsNot Nothing Then
                            wireList.Add(wire1)
                            wireList.Add(wire2)
                        End If
                    ElseIf wire1.CadPin1.X > wire2.CadPin2.X Then
                        pinList.Add(wire2.CadPin2)
                        pinList.Add(wire1.CadPin1)
                        If wireList IsNot Nothing Then
                            wireList.Add(wire2)
                            wireList.Add(wire1)
                        End If
                    ElseIf wire1.CadPin1.Y < wire2.CadPin2.Y Then
                        pinList.Add(wire1.CadPin1)
                        pinList.Add(wire2.CadPin2)
                        If wireList IsNot Nothing Then
                            wireList.Add(wire1)
                            wireList.Add(wire2)
                        End If
                    Else
                        pinList.Add(wire2.CadPin2)
                        pinList.Add(wire1.CadPin1)
                        If wireList IsNot Nothing Then
                            wireList.Add(wire2)
                            wireList.Add(wire1)
                        End If
                    End If
                    Return
                ElseIf wire1.CadPin1.Identical(wire2.CadPin2) Then
                    pinList.Add(wire1.CadPin1)
                    If wire1.CadPin2.X < wire2.CadPin1.X Then
                        pinList.Add(wire1.CadPin2)
                        pinList.Add(wire2.CadPin1)
                        If wireList IsNot Nothing Then
                            wireList.Add(wire1)
                            wireList.Add(wire2)
                        End If
                    ElseIf wire1.CadPin2.X > wire2.CadPin1.X Then
                        pinList.Add(wire2.CadPin1)
                        pinList.Add(wire1.CadPin2)
                        If wireList IsNot Nothing Then
                            wireList.Add(wire2)
                            wireList.Add(wire1)
                        End If
                    ElseIf wire1.CadPin2.Y < wire2.CadPin1.Y Then
                        pinList.Add(wire1.CadPin2)
                        pinList.Add(wire2.CadPin1)
                        If wireList IsNot Nothing Then
                            wireList.Add(wire1)
                            wireList.Add(wire2)
                        End If
                    Else
                        pinList.Add(wire2.CadPin1)
                        pinList.Add(wire1.CadPin2)
                        If wireList IsNot Nothing Then
                            wireList.Add(wire2)
                            wireList.Add(wire1)
                        End If
                    End If
                    Return
                ElseIf wire1.CadPin2.Identical(wire2.CadPin2) Then
                    pinList.Add(wire1.CadPin2)
                    If wire1.CadPin1.X < wire2.CadPin1.X Then
                        pinList.Add(wire1.CadPin1)
                        pinList.Add(wire2.CadPin1)
                        If wireList IsNot Nothing Then
                            wireList.Add(wire1)
                            wireList.Add(wire2)
                        End If
                    ElseIf wire1.CadPin1.X > wire2.CadPin1.X Then
                        pinList.Add(wire2.CadPin1)
                        pinList.Add(wire1.CadPin1)
                        If wireList IsNot Nothing Then
                            wireList.Add(wire2)
                            wireList.Add(wire1)
                        End If
                    ElseIf wire1.CadPin1.Y < wire2.CadPin1.Y Then
                        pinList.Add(wire1.CadPin1)
                        pinList.Add(wire2.CadPin1)
                        If wireList IsNot Nothing Then
                            wireList.Add(wire1)
                            wireList.Add(wire2)
                        End If
                    Else
                        pinList.Add(wire2.CadPin1)
                        pinList.Add(wire1.CadPin1)
                        If wireList IsNot Nothing Then
                            wireList.Add(wire2)
                            wireList.Add(wire1)
                        End If
                    End If
                    Return
                End If
            End If

            ' Fills pinList(1) and pinList(2), which the public method reads. The end nearer
            ' iuShapePin comes first, and CadPin2 comes first on equal distances.
            Dim distance1 As Double = CadDataExportDrawingPage.GetDistanceSquare(iuShapePin, wire1.CadPin1)
            Dim distance2 As Double = CadDataExportDrawingPage.GetDistanceSquare(iuShapePin, wire1.CadPin2)
            If distance1 < distance2 Then
                pinList.Add(wire1.CadPin1)
                pinList.Add(wire1.CadPin2)
            Else
                pinList.Add(wire1.CadPin2)
                pinList.Add(wire1.CadPin1)
            End If
            If wireList IsNot Nothing Then
                wireList.Add(wire1)
            End If
        End Sub

    End Class

End Class
