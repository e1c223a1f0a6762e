' Rebuilds the in/out links between tubing items on the active floor, and links each riser to the
' riser below it. RefreshConnectionsByFloor forces four layers visible and saves their previous
' state first. It then links indoor units and end caps to the tubes or header joints at their
' pins. Next it chooses a main tube starting from the given shape and walks it with
' TubeUnderConnect. A Finally block puts the saved visibility back on every exit path, including
' early Returns. RefreshConnectionsEachRiser chooses the link direction by comparing floor
' elevation with that of the first outdoor unit's floor.
Option Strict On

Imports Belnedex.DrawingObjects
Imports VALVIRIO.Common
Imports VALVIRIO.TubingSystemUtility

Partial Public Class TubingSystemConnection

    ' Layer keys of RefreshConnectionsByFloor, the same layers that RefreshConnections (.2) and
    ' the tube refresh (.4) open: tubes 1 and header joints 11 per floor, 13 and 100 shared.
    Private NotInheritable Class STSy
        Public Const CST_INT_PAGE_SHEET1 As Integer = ReservedLayerKeys.RefrigerantTubing
        Public Const CST_INT_PAGE_COIL_SHEET As Integer = ReservedLayerKeys.AutoConnectionsRefrigerant
    End Class
    Private Const CST_INT_PAGE_HEADERJOINT_SHEET As Integer = ReservedLayerKeys.HeaderJoint
    Private Const CST_INT_PAGE_CLOSED_SHEET As Integer = ReservedLayerKeys.OutdoorUnit

    ''' <summary>
    ''' Returns True only when the start shape's Tag is an OutdoorUnit and either no main tube is
    ''' found or the main tube ends with other than one out item. Every other path, including each
    ''' early Return in the riser branch, returns False.
    ''' </summary>
    Private Function RefreshConnectionsByFloor(ByVal startShape As SdoShape) As Boolean
        Dim retVal As Boolean = False
        ' Each layer's visibility is saved before it is forced on, and the Finally block restores
        ' these same four layers. A key changed here must therefore be changed there too.
        Dim isDefaultRiserLayerVisible As Boolean = _tubingSystem.SdoPage.Layers(_tubingSystem.ConvertToActiveFloorLayerKey(STSy.CST_INT_PAGE_SHEET1)).Visible
        'Tube's layer
        _tubingSystem.SdoPage.Layers(_tubingSystem.ConvertToActiveFloorLayerKey(STSy.CST_INT_PAGE_SHEET1)).Visible = True
        Dim isDefaultCoilLayerVisible As Boolean = _tubingSystem.SdoPage.Layers(STSy.CST_INT_PAGE_COIL_SHEET).Visible
        'Coil's layer
        _tubingSystem.SdoPage.Layers(STSy.CST_INT_PAGE_COIL_SHEET).Visible = True
        'HeaderJoint's layer
        Dim isDefaultHeaderJointLayerVisible As Boolean = _tubingSystem.SdoPage.Layers(_tubingSystem.ConvertToActiveFloorLayerKey(CST_INT_PAGE_HEADERJOINT_SHEET)).Visible
        _tubingSystem.SdoPage.Layers(_tubingSystem.ConvertToActiveFloorLayerKey(CST_INT_PAGE_HEADERJOINT_SHEET)).Visible = True
        Dim isDefaultClosedPipeLayerVisible As Boolean = _tubingSystem.SdoPage.Layers(CST_INT_PAGE_CLOSED_SHEET).Visible
        _tubingSystem.SdoPage.Layers(CST_INT_PAGE_CLOSED_SHEET).Visible = True
        Try


            ' The same point object is passed to GetReversePoint when the main tube is chosen,
            ' then handed to TubeUnderConnect as that tube's walk point.
            Dim reversePoint As SdoPoint

            'Indoor coil連線
            For Each indoorUnitItem As IndoorUnit In _tubingSystem.IndoorUnits.GetIndoorUnits
                If Not indoorUnitItem.Shape Is Nothing Then
                    ' Only indoor units on the active-floor form of layer key 10 are linked. The
                    ' first tube that accepts the unit's pin and lies on the active floor's tube
                    ' layer becomes the unit's only in item, and the unit becomes that tube's only
                    ' out item. Clearing before Add keeps repeated refreshes from stacking links.
                    If CType(indoorUnitItem.Shape, SdoShape).LayerKey = _tubingSystem.ConvertToActiveFloorLayerKey(10) Then
                        For Each tubeItem2 As Tube In _tubingSystem.Tubes
                            If tubeItem2.CheckConnection(DirectCast(indoorUnitItem.Shape, SdoShape).Pin) Then
                                If CType(tubeItem2.Shape, SdoShape).LayerKey = _tubingSystem.ConvertToActiveFloorLayerKey(STSy.CST_INT_PAGE_SHEET1) Then
                                    indoorUnitItem.InItems.Clear()
                                    indoorUnitItem.InItems.Add(tubeItem2)

                                    tubeItem2.OutItems.Clear()
                                    tubeItem2.OutItems.Add(indoorUnitItem)

                                    Exit For
                                End If
                            End If
                        Next

                        ' Runs for every indoor unit on that layer, whether or not a tube matched
                        ' its pin.
                        SetDesignPipeLength(indoorUnitItem)
                    End If
                End If
            Next

            For Each endCapItem As EndCap In _tubingSystem.EndCaps
                If Not endCapItem.Shape Is Nothing Then
                    ' A cap owned by a tube is linked to the first active-floor tube touching its
                    ' pin. A cap owned by a header joint is linked to the first header joint with
                    ' a function point identical to the pin.
                    If CType(endCapItem.Shape, SdoShape).LayerKey = _tubingSystem.ConvertToActiveFloorLayerKey(CST_INT_PAGE_HEADERJOINT_SHEET) Then

                        If Not endCapItem.OwnerTube Is Nothing Then
                            For Each tubeItem3 As Tube In _tubingSystem.Tubes.Where(Function(item) item.FloorKey = _tubingSystem.ActiveFloorKey)
                                If tubeItem3.CheckConnection(DirectCast(endCapItem.Shape, SdoShape).Pin) Then
                                    endCapItem.InItems.Clear()
                                    endCapItem.InItems.Add(tubeItem3)

                                    tubeItem3.OutItems.Clear()
                                    tubeItem3.OutItems.Add(endCapItem)
                                    Exit For
                                End If
                            Next
                        ElseIf Not endCapItem.OwnerHeaderJoint Is Nothing Then
                            Dim isConnected As Boolean = False
                            For Each headerJointItem As HeaderJoint In _tubingSystem.HeaderJoints
                                For Each headerJointFunctionPoint As SdoFunctionPoint In DirectCast(headerJointItem.Shape, SdoShape).FunctionPoints
                                    If headerJointFunctionPoint.Location.Identical(DirectCast(endCapItem.Shape, SdoShape).Pin) Then
                                        endCapItem.InItems.Clear()
                                        endCapItem.InItems.Add(headerJointItem)

                                        ' Only the cap side is cleared here; the header joint's
                                        ' OutItems is appended to, so its other out items stay.
                                        headerJointItem.OutItems.Add(endCapItem)

                                        isConnected = True

                                        Exit For

                                    End If
                                Next

                                ' The inner Exit For leaves only the function-point loop, so this
                                ' flag also stops the header-joint loop after the first match.
                                If isConnected Then
                                    Exit For
                                End If
                            Next
                        End If
                    End If
                End If
            Next

            ' Stays Nothing when no tube qualifies; the outdoor-unit branch then clears links
            ' instead of walking a tube.
            Dim mainTube As Tube = Nothing
            reversePoint = New SdoPoint(0, 0)

            '連線先幹管, 指定 to out door unit
            If Not startShape Is Nothing Then
                For Each tubeItem4 As Tube In _tubingSystem.Tubes
                    ' A tube qualifies when GetReversePoint succeeds for the start pin and the
                    ' tube is on the active floor's tube layer. From a riser, tubes that already
                    ' have in items are passed over, so the first qualifying tube with no feed
                    ' wins.
                    If tubeItem4.GetReversePoint(startShape.Pin, reversePoint) AndAlso CType(tubeItem4.Shape, SdoShape).LayerKey = _tubingSystem.ConvertToActiveFloorLayerKey(STSy.CST_INT_PAGE_SHEET1) Then
                        '找到連線先到室外機的圖形物件來指定幹管，若是上排管在上層有進管，則優先選到幹管
                        If TypeOf (startShape.Tag) Is Riser AndAlso tubeItem4.InItems.Count > 0 Then
                            Continue For
                        End If
                        mainTube = tubeItem4
                        Exit For
                    End If
                Next

                ' With no main tube, the tee from GetMainPipeConnectTees loses its out items when
                ' SetOutdoorUnit is set. Otherwise the first outdoor unit's out items are cleared.
                ' Either way the result is True.
                If TypeOf (startShape.Tag) Is OutdoorUnit Then
                    If mainTube Is Nothing Then
                        If Not _tubingSystem.SetOutdoorUnit Is Nothing Then
                            Dim branchItem As Branch = Me.GetMainPipeConnectTees
                            If Not branchItem Is Nothing Then
                                branchItem.OutItems.Clear()
                            End If
                        Else
                            _tubingSystem.OutdoorUnits.First.OutItems.Clear()
                        End If
                        retVal = True
                    Else
                        ' The tube is flagged and stored on the system, then walked downstream
                        ' from reversePoint. Only after that walk is it fed by the branch tee or
                        ' by the first outdoor unit.
                        mainTube.IsMainTube = True

                        _tubingSystem.MainTube = mainTube

                        TubeUnderConnect(mainTube, reversePoint, Nothing)

                        '連線分歧到幹管
                        If Not _tubingSystem.SetOutdoorUnit Is Nothing Then
                            Dim branchItem As Branch = Me.GetMainPipeConnectTees
                            If Not branchItem Is Nothing Then
                                mainTube.InItems.Clear()
                                mainTube.InItems.Add(branchItem)

                                branchItem.OutItems.Clear()
                                branchItem.OutItems.Add(mainTube)
                            End If
                        Else
                            mainTube.InItems.Clear()
                            mainTube.InItems.Add(_tubingSystem.OutdoorUnits.ItemAt(0))

                            _tubingSystem.OutdoorUnits.First.OutItems.Clear()
                            _tubingSystem.OutdoorUnits.First.OutItems.Add(mainTube)
                        End If

                        ' For example, a main tube whose walk leaves it with two out items, or
                        ' with none, clears all connection items and returns True.
                        If mainTube.OutItems.Count <> 1 Then
                            _tubingSystem.ConnectItemsClear()

                            retVal = True
                        End If
                    End If
                ElseIf TypeOf (startShape.Tag) Is Riser AndAlso Not mainTube Is Nothing Then
                    Dim currRiser As Riser = CType(startShape.Tag, Riser)

                    ' A riser that already has two or more out items is left unchanged.
                    If currRiser.OutItems.Count >= 2 Then
                        Return retVal
                    End If

                    TubeUnderConnect(mainTube, reversePoint, Nothing)

                    ' Unlike the outdoor-unit path, the main tube's InItems is appended to rather
                    ' than cleared before the riser is added.
                    mainTube.InItems.Add(currRiser)

                    currRiser.OutItems.Add(mainTube)

                    If TypeOf (currRiser.InItems(0)) Is Tube Then
                        Return retVal
                    End If

                    ' Extra tubes are collected only when the riser still has fewer than two out
                    ' items, is not on the first outdoor unit's floor, and is not a Middle riser.
                    If currRiser.OutItems.Count < 2 AndAlso currRiser.FloorKey <> _tubingSystem.OutdoorUnits.First.FloorKey AndAlso currRiser.Type <> RISER_TYPE_ENUM.Middle Then
                        Dim otherTubeList As New List(Of Tube)

                        'loop all tube, 有幾條同一高度的 tube是接到heder
                        For Each tubeItem12 As Tube In _tubingSystem.Tubes
                            ' Candidates are active-floor tubes touching the riser pin. The main
                            ' tube, repeats and tubes already feeding the riser are excluded.
                            If tubeItem12.FloorKey = _tubingSystem.ActiveFloorKey AndAlso tubeItem12.CheckConnection(DirectCast(currRiser.Shape, SdoShape).Pin) AndAlso tubeItem12 IsNot mainTube AndAlso Not otherTubeList.Contains(tubeItem12) AndAlso Not tubeItem12.OutItems.Contains(currRiser) Then
                                otherTubeList.Add(tubeItem12)
                            End If
                        Next

                        'loop 這些tube去找出順方向的tube, 接到headerJoint
                        For Each tubeItem5 As Tube In otherTubeList
                            ' Starting from an empty riser, the main tube brings the out count to
                            ' 1 and the first candidate brings it to 2. The second candidate
                            ' therefore returns before anything is linked.
                            If currRiser.OutItems.Count > 1 Then
                                Return retVal
                            Else
                                tubeItem5.InItems.Clear()
                                tubeItem5.InItems.Add(currRiser)

                                If Not currRiser.OutItems.Contains(currRiser) Then
                                    currRiser.OutItems.Add(tubeItem5)
                                End If
                            End If

                            ' Each candidate gets a fresh point and is walked only when
                            ' GetReversePoint succeeds for the riser pin.
                            Dim res As New SdoPoint(0, 0)

                            If tubeItem5.GetReversePoint(DirectCast(currRiser.Shape, SdoShape).Pin, res) Then
                                TubeUnderConnect(tubeItem5, res, Nothing)
                            End If
                        Next

                        Return retVal
                    End If
                End If
            End If
        Finally
            ' Runs after the early Returns above as well as after exceptions, so forced visibility
            ' never outlives the call.
            _tubingSystem.SdoPage.Layers(_tubingSystem.ConvertToActiveFloorLayerKey(STSy.CST_INT_PAGE_SHEET1)).Visible = isDefaultRiserLayerVisible
            _tubingSystem.SdoPage.Layers(STSy.CST_INT_PAGE_COIL_SHEET).Visible = isDefaultCoilLayerVisible
            _tubingSystem.SdoPage.Layers(_tubingSystem.ConvertToActiveFloorLayerKey(CST_INT_PAGE_HEADERJOINT_SHEET)).Visible = isDefaultHeaderJointLayerVisible
            _tubingSystem.SdoPage.Layers(CST_INT_PAGE_CLOSED_SHEET).Visible = isDefaultClosedPipeLayerVisible
        End Try

        Return retVal
    End Function

    ''' <summary>
    ''' Does nothing when rs is Nothing or has no lower riser. A riser whose floor is above the
    ''' first outdoor unit's floor is fed by its lower riser. A riser at or below that elevation
    ''' feeds its lower riser instead. For example, with the outdoor floor at 0, a riser at 3.5
    ''' links lower to rs, while one at 0 or -3 links rs to lower. Links are appended, not cleared.
    ''' </summary>
    Private Sub RefreshConnectionsEachRiser(ByVal rs As Riser)
        If Not rs Is Nothing Then
            Dim lowRiser As Riser = CType(rs.GetLowerRiser, Riser)
            If Not lowRiser Is Nothing Then
                Dim j As Decimal = _tubingSystem.Floors(_tubingSystem.OutdoorUnits.First.FloorKey).Elevation
                If rs.Floor.Elevation > j Then
                    rs.InItems.Add(lowRiser)
                    lowRiser.OutItems.Add(rs)
                Else
                    rs.OutItems.Add(lowRiser)
                    lowRiser.InItems.Add(rs)
                End If
            End If
        End If
    End Sub

End Class
