' Decides, while shapes of a large PAC system are being dragged, whether the move goes ahead and
' which tube endpoints follow it. LargePACMoving first maps each outdoor unit's shape key to its
' system position. It then sorts the dragged shapes into the indoor unit, outdoor units and tubes,
' with the three PAC main tubes told apart by identity. A drag of the indoor unit together with
' every outdoor unit and main tube its system count needs passes straight through once
' PAC_ShapePositionCheck succeeds. Otherwise the dragged tubes are taken out of e.ShapeList and,
' when auto line tip connection is on, the predicted tube outlines are tested for overlapping
' segments. True is returned on the paths that reject the move, False when it proceeds.
Option Strict Off
Option Explicit On
Imports VALVIRIO.SystemDrawing.Model
Imports Belnedex.DrawingObjects
Imports VALVIRIO.SystemDrawing.Model.GlobalModule

Partial Public Class SPGDSSdoWrapper
    Inherits SdoWrapperBase

#Region "Protected Method"

#Region "▣ Moving "

#Region "LargePACMoving"
    ''' <summary>
    ''' Reads _activeSystem (LargePACDetail, LargePACUnits, PacMainTube_1 to _3, Tubes) and
    ''' _sdoActivePage. As side effects it may remove tube shapes from e.ShapeList and set
    ''' SizeTextResetFlg on tubes, sometimes before the final verdict is known.
    ''' </summary>
    Public Function LargePACMoving(ByVal e As Belnedex.DrawingObjects.SdoOffsetCancelShapesEventArgs) As Boolean

        'Indoor、PACが移動可能か否かを判定。
        Dim PACINMoveOK = False
        ' Only set to True right before a Return True, so reaching the last line of the method
        ' returns False.
        Dim ReturnFlg As Boolean = False

        Dim IDUMoveOK As Boolean = False
        Dim ODUMoveOK As Boolean = False
        Dim ODUMoveOK_2 As Boolean = False
        Dim ODUMoveOK_3 As Boolean = False
        Dim MainTubeMoveOK_1 As Boolean = False
        Dim MainTubeMoveOK_2 As Boolean = False
        Dim MainTubeMoveOK_3 As Boolean = False
        Dim MainTubeMoveOK As Boolean = False

        Dim TargetShapeList As List(Of SdoShape) = New List(Of SdoShape)
        Dim TargetTubeFlg As Boolean = False

        Dim IDUCheckFlg As Boolean = False

        Dim TargetTube As SdoShape = Nothing

        ' Three slots, indexed 0 to 2, hold the dragged outdoor unit shape for the first, second
        ' and third system; a slot stays Nothing when that unit is not in the drag.
        Dim ODUList As SdoShape() = New SdoShape(2) {}

        Dim ODUShape As SdoShape() = New SdoShape(2) {}

        ' Selects below how many outdoor unit and main tube pairs must be dragged with the indoor
        ' unit for a whole-group move; values other than 1, 2 or 3 never allow one.
        Dim SystemCount As Integer = _activeSystem.LargePACDetail.SystemCount
        Dim LargePACSysPos As GlobalModule.LargePACSysPos

        Dim BaseIDUShape = If(_activeSystem.IndoorUnits.Any AndAlso Not _activeSystem.IndoorUnits.First().Shape Is Nothing, _activeSystem.IndoorUnits.First().Shape, Nothing)

        Dim ODUShapeKey As Integer()

        ' Indexed by the LargePACSysPos key; the slot for a position with no unit or no shape
        ' keeps the default 0.
        ODUShapeKey = New Integer(2) {}

        ' For each system position, records the key and shape of its first unit cast as
        ' OutdoorUnit, so dragged shapes can be matched to a position by key.
        For Each pos As KeyValuePair(Of GlobalModule.LargePACSysPos, TubingSystem.LargePACunit) In _activeSystem.LargePACUnits
            If pos.Value.Units.Any AndAlso Not CType(pos.Value.Units.First(), OutdoorUnit).Shape Is Nothing Then
                ODUShapeKey(pos.Key) = CType((pos.Value.Units.First().Shape), SdoShape).Key
                ODUShape(pos.Key) = pos.Value.Units.First().Shape
            End If
        Next
        ' Classifies every dragged shape; each shape is tested against all three categories, so
        ' the flags accumulate over the whole selection.
        For Each shape As SdoShape In e.ShapeList
            ' The indoor unit's shape is kept as the anchor whose function points the connected
            ' tubes follow later.
            If TypeOf (shape.Tag) Is IndoorUnit Then
                IDUCheckFlg = True
                TargetTubeFlg = True
                TargetTube = shape
            End If
            If TypeOf (shape.Tag) Is OutdoorUnit Then
                ODUMoveOK = True
                ' Select Case takes only the first matching position, so a key equal to two slots
                ' counts for the earlier one.
                Select Case shape.Key

                    Case ODUShapeKey(LargePACSysPos.First)
                        MainTubeMoveOK_1 = True
                        ODUList(0) = shape
                    Case ODUShapeKey(LargePACSysPos.Second)
                        MainTubeMoveOK_2 = True
                        ODUList(1) = shape
                    Case ODUShapeKey(LargePACSysPos.Third)
                        MainTubeMoveOK_3 = True
                        ODUList(2) = shape
                End Select

            End If

            ' Each dragged tube is remembered in TargetShapeList so it can later be dropped from
            ' the drag, and the three PAC main tubes are recognised by reference.
            Dim e1 = TryCast(shape.Tag, Tube)
            If e1 IsNot Nothing Then
                MainTubeMoveOK = True
                TargetShapeList.Add(shape)

                ' PacMainTube_1 sets IDUMoveOK, and PacMainTube_2 and _3 set ODUMoveOK_2 and _3;
                ' these pair with MainTubeMoveOK_n, which is set by the outdoor units, in the
                ' whole-group test below.
                Select Case e1 Is _activeSystem.PacMainTube_1
                    Case True
                        IDUMoveOK = True
                    Case Else
                        If e1 Is _activeSystem.PacMainTube_2 Then
                            ODUMoveOK_2 = True
                        ElseIf e1 Is _activeSystem.PacMainTube_3 Then
                            ODUMoveOK_3 = True
                        End If
                End Select
            End If
        Next

        ' A whole-group move needs the indoor unit plus, for each system, its outdoor unit and its
        ' main tube. Example: with SystemCount 2, dragging the indoor unit, both outdoor units and
        ' main tubes 1 and 2 gives True; leaving out main tube 2 gives False.
        If IDUCheckFlg Then
            Select Case SystemCount
                Case 1 '1システムの時
                    If MainTubeMoveOK_1 AndAlso IDUMoveOK Then
                        PACINMoveOK = True
                    End If
                Case 2 '2システムの時
                    If MainTubeMoveOK_1 AndAlso IDUMoveOK _
                    AndAlso MainTubeMoveOK_2 AndAlso ODUMoveOK_2 Then
                        PACINMoveOK = True
                    End If
                Case 3 '3システムの時
                    If MainTubeMoveOK_1 Then
                        If IDUMoveOK Then
                            If MainTubeMoveOK_2 AndAlso ODUMoveOK_2 Then
                                If MainTubeMoveOK_3 AndAlso ODUMoveOK_3 Then
                                    PACINMoveOK = True
                                End If
                            End If
                        End If
                    End If

                Case Else

            End Select
        End If

        ' The position check runs on every path, whole-group or not. On failure it clears
        ' InterlockingDeleteLines and returns True before any tube handling.
        If Not PAC_ShapePositionCheck(e.ShapeList, PACINMoveOK) Then

            _activeSystem.InterlockingDeleteLines.Clear()
            ' In the duct and piping insert modes of an editable system, the information layer is
            ' refreshed first, as the existing comment says, to the state before reverting.
            If _activeSystem.IsEditable AndAlso _inputMode = GlobalModule.InputModeTypes.InsertDuctSystem Then
                '先に戻す前の状態にフィルターを更新しておく
                _activeSystem.Drawing.RefreshInformationLayer(False, False)
            End If
            If _activeSystem.IsEditable AndAlso _inputMode = GlobalModule.InputModeTypes.InsertPipingSystem Then
                '先に戻す前の状態にフィルターを更新しておく
                _activeSystem.Drawing.RefreshInformationLayer(False, False)
            End If
            Return True

        End If
        ' A complete group moves rigidly, so no tube endpoint is recomputed and nothing is removed
        ' from e.ShapeList.
        If PACINMoveOK Then
            Return False
        End If
        'System内にメインチューブがひとつ以上存在する場合、
        If MainTubeMoveOK Then
            If Not TargetTubeFlg Then
            End If
        End If

        ' When the indoor unit is dragged without any outdoor unit, the dragged tubes are removed
        ' from the selection so they are not offset bodily, and only the tubes attached to the
        ' indoor unit are re-checked.
        If IDUCheckFlg AndAlso Not MainTubeMoveOK_1 AndAlso Not MainTubeMoveOK_2 AndAlso Not MainTubeMoveOK_3 Then
            For Each TargetShape As SdoShape In TargetShapeList
                e.ShapeList.Remove(TargetShape)
            Next

            ' Without auto line tip connection, the tubes are only removed and no overlap test
            ' runs.
            If _sdoActivePage.Root.IsAutoLineTipConnection AndAlso Not TargetTube Is Nothing Then

                Dim ConnectedTubeVertexes As List(Of SdoPointCollection) = New List(Of SdoPointCollection)
                Dim ConnectedTubeShapeTypes As List(Of SdoShapeTypes) = New List(Of SdoShapeTypes)

                ' Holding Ctrl keeps the point from GetCorrectedPoint; otherwise the point is
                ' snapped to the centre of a 200-unit grid cell.
                Dim IsIdentical As Boolean = ((Control.ModifierKeys And Keys.Control) = Keys.Control)

                ' LastIndex is -1 when the shape has no function points, so the loop body never
                ' runs.
                Dim LastIndex As Integer = TargetTube.FunctionPoints.Count - 1

                For j As Integer = 0 To LastIndex
                    Dim func As SdoPoint = TargetTube.FunctionPoints.Item(j).Location
                    Dim fl As SdoPoint = GetCorrectedPoint(func, Nothing)
                    If Not IsIdentical Then
                        ' Integer division snaps to the cell centre. X 450 gives 450 \ 200 = 2 and
                        ' 2 * 200 + 100 = 500, while X 130 gives 100. The Y offsets below separate
                        ' endpoints that land in the same cell.
                        fl = New SdoPoint(CType((func.X \ 200) * 200 + 100, Double), CType((func.Y \ 200) * 200 + 100, Double))
                        ' With two points, the first gets +10 in Y and the second -10. With three,
                        ' the first gets +20, the last -20 and the middle stays put. Any other
                        ' count keeps the snapped cell centre.
                        Select Case TargetTube.FunctionPoints.Count
                            Case 2
                                If j = 0 Then
                                    fl.Y += 10
                                Else
                                    fl.Y -= 10
                                End If
                            Case 3
                                If j = 0 Then
                                    fl.Y += 20
                                ElseIf j = 2 Then
                                    fl.Y -= 20
                                End If
                            Case Else
                        End Select
                    End If


                    ' The tube is looked up in _activeSystem.Tubes by the same index j as the
                    ' function point; a missing or shapeless tube is skipped.
                    Dim tb As Tube = _activeSystem.Tubes.ItemAt(j)
                    If Not tb Is Nothing AndAlso Not tb.Shape Is Nothing Then
                        ' Tubes still in e.ShapeList move with the drag itself, so only tubes left
                        ' behind need a predicted endpoint.
                        If Not e.ShapeList.Contains(tb.Shape) Then
                            Dim bd As SdoPointCollection = New SdoPointCollection()
                            ' The prediction is built in a new collection loaded through Import.
                            ' The endpoint attached to the anchor, at its recorded function point
                            ' index, is moved to fl using the routine for the tube's shape type;
                            ' tubes of other shape types are added unchanged.
                            bd.Import(tb.Shape.Vertexes)
                            If tb.Shape.ShapeType = SdoShapeTypes.直角ポリライン Then
                                If tb.StartConnectedShapeKey = TargetTube.Key Then
                                    SdoRightAnglePolylineShape.MoveVertexePoint(bd, tb.StartConnectedFunctionPointIndex, fl)
                                ElseIf tb.EndConnectedShapeKey = TargetTube.Key Then
                                    SdoRightAnglePolylineShape.MoveVertexePoint(bd, tb.EndConnectedFunctionPointIndex, fl)
                                End If
                            ElseIf tb.Shape.ShapeType = SdoShapeTypes.線分 Then
                                If tb.StartConnectedShapeKey = TargetTube.Key Then
                                    SdoLineShape.MoveVertexePoint(bd, tb.StartConnectedFunctionPointIndex, fl)
                                ElseIf tb.EndConnectedShapeKey = TargetTube.Key Then
                                    SdoLineShape.MoveVertexePoint(bd, tb.EndConnectedFunctionPointIndex, fl)
                                End If
                            End If
                            ' The two lists stay index-aligned: entry n of the vertices matches
                            ' entry n of the shape types used by the overlap test.
                            ConnectedTubeVertexes.Add(bd)
                            ConnectedTubeShapeTypes.Add(tb.Shape.ShapeType)
                        End If
                    End If
                Next

                ' Compares every segment of each predicted tube with every segment of every other
                ' tube; the first overlap found stops all the loops.
                Dim isntvalid As Boolean = False
                For c = 0 To ConnectedTubeVertexes.Count - 1
                    Dim ShapeLines1 As List(Of SdoLine) = ConnectedTubeVertexes(c).ToLineList(ConnectedTubeVertexes(c).IsClosed)
                    For Each line1 As SdoLine In ShapeLines1
                        For i = 0 To ConnectedTubeVertexes.Count - 1
                            If i <> c Then
                                Dim ShapeLines2 As List(Of SdoLine) = ConnectedTubeVertexes(i).ToLineList(ConnectedTubeVertexes(i).IsClosed)
                                For Each line2 As SdoLine In ShapeLines2
                                    ' A pair is skipped when line1 starts exactly where line2
                                    ' ends, so tubes meeting at a shared point do not count as
                                    ' overlapping.
                                    If Not line1.P1.Identical(line2.P2) Then
                                        ' For right-angle polylines, SdoTools.LineOverlap is tried
                                        ' first, and Tube.LineOverlap is still tried when it finds
                                        ' nothing; other shape types get only Tube.LineOverlap.
                                        If ConnectedTubeShapeTypes(c) = SdoShapeTypes.直角ポリライン AndAlso SdoTools.LineOverlap(line2.P1, line2.P2, line1.P1, line1.P2) Then
                                            isntvalid = True
                                            Exit For
                                        ElseIf Tube.LineOverlap(line2.P1, line2.P2, line1.P1, line1.P2) Then
                                            isntvalid = True
                                            Exit For
                                        End If
                                    End If
                                Next
                            End If
                            ' Exit For leaves only the innermost loop, so the flag is checked
                            ' again at each loop level to break out completely.
                            If isntvalid Then
                                Exit For
                            End If
                        Next
                        If isntvalid Then
                            Exit For
                        End If
                    Next
                    If isntvalid Then
                        Exit For
                    End If
                Next
                ' An overlap rejects the move. Otherwise every tube in the system, not only the
                ' connected ones, has SizeTextResetFlg set.
                If isntvalid Then
                    ReturnFlg = True
                    Return True
                Else
                    For Each t In _activeSystem.Tubes
                        t.SizeTextResetFlg = True
                    Next
                End If
            End If

        End If

        ' AndAlso binds tighter than OrElse, so this reads as (no indoor unit and outdoor unit 1
        ' dragged) or outdoor unit 2 or 3 dragged. This block can run after the indoor unit block
        ' above.
        If Not IDUCheckFlg AndAlso MainTubeMoveOK_1 OrElse (MainTubeMoveOK_2 OrElse MainTubeMoveOK_3) Then
            For Each TargetShape As SdoShape In TargetShapeList
                e.ShapeList.Remove(TargetShape)
            Next
            ' Here the predicted outlines come from the outdoor unit pins rather than from the
            ' indoor unit's function points.
            If _sdoActivePage.Root.IsAutoLineTipConnection Then

                Dim ConnectedTubeVertexes As List(Of SdoPointCollection) = New List(Of SdoPointCollection)
                Dim ConnectedTubeShapeTypes As List(Of SdoShapeTypes) = New List(Of SdoShapeTypes)

                Dim IsIdentical As Boolean = ((Control.ModifierKeys And Keys.Control) = Keys.Control)

                ' If the first system's outdoor unit was dragged, main tube 1 gets a predicted
                ' endpoint at the unit's snapped pin. Otherwise the main tube's current vertices
                ' are added, so moved tubes are still tested against it.
                If MainTubeMoveOK_1 AndAlso Not ODUList(0) Is Nothing Then
                    Dim func As SdoPoint = ODUList(0).Pin
                    Dim fl As SdoPoint = GetCorrectedPoint(func, Nothing)

                    Dim OyaTubeShapeKey As Integer = ODUList(0).Key
                    If Not IsIdentical Then
                        ' The same 200-unit cell centre snapping applies, with no Y offset because
                        ' the pin is a single point.
                        fl = New SdoPoint(CDbl((func.X \ 200I) * 200I + 100I), CDbl((func.Y \ 200I) * 200I + 100I))
                    End If

                    Dim tb As Tube = _activeSystem.PacMainTube_1
                    If Not tb Is Nothing AndAlso Not tb.Shape Is Nothing Then
                        ' A main tube that is itself part of the drag adds nothing to the check.
                        If Not e.ShapeList.Contains(tb.Shape) Then
                            Dim bd As SdoPointCollection = New SdoPointCollection()
                            bd.Import(tb.Shape.Vertexes)
                            If tb.Shape.ShapeType = SdoShapeTypes.直角ポリライン Then
                                If tb.StartConnectedShapeKey = OyaTubeShapeKey Then
                                    SdoRightAnglePolylineShape.MoveVertexePoint(bd, tb.StartConnectedFunctionPointIndex, fl)
                                ElseIf tb.EndConnectedShapeKey = OyaTubeShapeKey Then
                                    SdoRightAnglePolylineShape.MoveVertexePoint(bd, tb.EndConnectedFunctionPointIndex, fl)
                                End If
                            ElseIf tb.Shape.ShapeType = SdoShapeTypes.線分 Then
                                If tb.StartConnectedShapeKey = OyaTubeShapeKey Then
                                    SdoLineShape.MoveVertexePoint(bd, tb.StartConnectedFunctionPointIndex, fl)
                                ElseIf tb.EndConnectedShapeKey = OyaTubeShapeKey Then
                                    SdoLineShape.MoveVertexePoint(bd, tb.EndConnectedFunctionPointIndex, fl)
                                End If
                            End If
                            ConnectedTubeVertexes.Add(bd)
                            ConnectedTubeShapeTypes.Add(tb.Shape.ShapeType)
                            ' The size text flag is set as soon as the prediction is built, before
                            ' the overlap result is known.
                            tb.SizeTextResetFlg = True
                        End If
                    End If
                ElseIf Not _activeSystem.PacMainTube_1 Is Nothing Then
                    ' The current Vertexes collection is added directly, and the overlap test only
                    ' reads it.
                    ConnectedTubeVertexes.Add(_activeSystem.PacMainTube_1.Shape.Vertexes)
                    ConnectedTubeShapeTypes.Add(_activeSystem.PacMainTube_1.Shape.ShapeType)
                End If


                ' Same as for the first system, using slot 1 of ODUList and PacMainTube_2.
                If MainTubeMoveOK_2 AndAlso Not ODUList(1) Is Nothing Then
                    Dim func As SdoPoint = ODUList(1).Pin
                    Dim fl As SdoPoint = GetCorrectedPoint(func, Nothing)

                    Dim OyaTubeShapeKey As Integer = ODUList(1).Key
                    If Not IsIdentical Then
                        fl = New SdoPoint(CDbl((func.X \ 200I) * 200I + 100I), CDbl((func.Y \ 200I) * 200I + 100I))
                    End If

                    Dim tb As Tube = _activeSystem.PacMainTube_2
                    If Not tb Is Nothing AndAlso Not tb.Shape Is Nothing Then
                        If Not e.ShapeList.Contains(tb.Shape) Then
                            Dim bd As SdoPointCollection = New SdoPointCollection()
                            bd.Import(tb.Shape.Vertexes)
                            If tb.Shape.ShapeType = SdoShapeTypes.直角ポリライン Then
                                If tb.StartConnectedShapeKey = OyaTubeShapeKey Then
                                    SdoRightAnglePolylineShape.MoveVertexePoint(bd, tb.StartConnectedFunctionPointIndex, fl)
                                ElseIf tb.EndConnectedShapeKey = OyaTubeShapeKey Then
                                    SdoRightAnglePolylineShape.MoveVertexePoint(bd, tb.EndConnectedFunctionPointIndex, fl)
                                End If
                            ElseIf tb.Shape.ShapeType = SdoShapeTypes.線分 Then
                                If tb.StartConnectedShapeKey = OyaTubeShapeKey Then
                                    SdoLineShape.MoveVertexePoint(bd, tb.StartConnectedFunctionPointIndex, fl)
                                ElseIf tb.EndConnectedShapeKey = OyaTubeShapeKey Then
                                    SdoLineShape.MoveVertexePoint(bd, tb.EndConnectedFunctionPointIndex, fl)
                                End If
                            End If
                            ConnectedTubeVertexes.Add(bd)
                            ConnectedTubeShapeTypes.Add(tb.Shape.ShapeType)
                            tb.SizeTextResetFlg = True
                        End If
                    End If
                ElseIf Not _activeSystem.PacMainTube_2 Is Nothing Then
                    ConnectedTubeVertexes.Add(_activeSystem.PacMainTube_2.Shape.Vertexes)
                    ConnectedTubeShapeTypes.Add(_activeSystem.PacMainTube_2.Shape.ShapeType)
                End If

                ' Same again for the third system, using slot 2 and PacMainTube_3.
                If MainTubeMoveOK_3 AndAlso Not ODUList(2) Is Nothing Then
                    Dim func As SdoPoint = ODUList(2).Pin
                    Dim fl As SdoPoint = GetCorrectedPoint(func, Nothing)

                    Dim OyaTubeShapeKey As Integer = ODUList(2).Key
                    If Not IsIdentical Then
                        fl = New SdoPoint(CDbl((func.X \ 200I) * 200I + 100I), CDbl((func.Y \ 200I) * 200I + 100I))
                    End If

                    Dim tb As Tube = _activeSystem.PacMainTube_3
                    If Not tb Is Nothing AndAlso Not tb.Shape Is Nothing Then
                        If Not e.ShapeList.Contains(tb.Shape) Then
                            Dim bd As SdoPointCollection = New SdoPointCollection()
                            bd.Import(tb.Shape.Vertexes)
                            If tb.Shape.ShapeType = SdoShapeTypes.直角ポリライン Then
                                If tb.StartConnectedShapeKey = OyaTubeShapeKey Then
                                    SdoRightAnglePolylineShape.MoveVertexePoint(bd, tb.StartConnectedFunctionPointIndex, fl)
                                ElseIf tb.EndConnectedShapeKey = OyaTubeShapeKey Then
                                    SdoRightAnglePolylineShape.MoveVertexePoint(bd, tb.EndConnectedFunctionPointIndex, fl)
                                End If
                            ElseIf tb.Shape.ShapeType = SdoShapeTypes.線分 Then
                                If tb.StartConnectedShapeKey = OyaTubeShapeKey Then
                                    SdoLineShape.MoveVertexePoint(bd, tb.StartConnectedFunctionPointIndex, fl)
                                ElseIf tb.EndConnectedShapeKey = OyaTubeShapeKey Then
                                    SdoLineShape.MoveVertexePoint(bd, tb.EndConnectedFunctionPointIndex, fl)
                                End If
                            End If
                            ConnectedTubeVertexes.Add(bd)
                            ConnectedTubeShapeTypes.Add(tb.Shape.ShapeType)
                            tb.SizeTextResetFlg = True
                        End If
                    End If
                ElseIf Not _activeSystem.PacMainTube_3 Is Nothing Then
                    ConnectedTubeVertexes.Add(_activeSystem.PacMainTube_3.Shape.Vertexes)
                    ConnectedTubeShapeTypes.Add(_activeSystem.PacMainTube_3.Shape.ShapeType)
                End If

                ' Runs the same all-pairs segment test as in the indoor unit case, over the one to
                ' three main tube outlines gathered above.
                Dim isntvalid As Boolean = False
                For c = 0 To ConnectedTubeVertexes.Count - 1
                    Dim ShapeLines1 As List(Of SdoLine) = ConnectedTubeVertexes(c).ToLineList(ConnectedTubeVertexes(c).IsClosed)
                    For Each line1 As SdoLine In ShapeLines1
                        For i = 0 To ConnectedTubeVertexes.Count - 1
                            If i <> c Then
                                Dim ShapeLines2 As List(Of SdoLine) = ConnectedTubeVertexes(i).ToLineList(ConnectedTubeVertexes(i).IsClosed)
                                For Each line2 As SdoLine In ShapeLines2
                                    If Not line1.P1.Identical(line2.P2) Then

                                        If ConnectedTubeShapeTypes(c) = SdoShapeTypes.直角ポリライン AndAlso SdoTools.LineOverlap(line2.P1, line2.P2, line1.P1, line1.P2) Then
                                            isntvalid = True
                                            Exit For
                                        ElseIf Tube.LineOverlap(line2.P1, line2.P2, line1.P1, line1.P2) Then
                                            isntvalid = True
                                            Exit For
                                        End If
                                    End If
                                Next
                            End If
                            If isntvalid Then
                                Exit For
                            End If
                        Next
                        If isntvalid Then
                            Exit For
                        End If
                    Next
                    If isntvalid Then
                        Exit For
                    End If
                Next
                ' Unlike the indoor unit case, no tube flags are set here when the test passes,
                ' because each moved main tube was flagged above.
                If isntvalid Then
                    ReturnFlg = True
                    Return True
                End If
            End If
        End If

        ' Reached when no check rejected the move.
        Return ReturnFlg
    End Function

#End Region

#End Region

#End Region
End Class
