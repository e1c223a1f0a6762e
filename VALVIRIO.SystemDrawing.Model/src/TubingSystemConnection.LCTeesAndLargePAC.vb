' Rebuilds the in/out link graph of a large PAC tubing system and places tee branches where tubes
' meet. RefreshConnectLPAC drives the rebuild. It clears every link on the units, tubes, branches
' and headers, then calls CollectLargePACTubes to re-index tubes against the indoor unit's
' function points. It then calls SetLargePAC_InOut for each main tube, which relinks that system's
' outdoor units, tubes and branches and then sizes them. SetLCTees and SetLCTeesDT create, move or
' delete a tee where one inlet tube feeds two outlet tubes, and both use SetLCTeesDirection to
' orient it.
Option Explicit On

Imports System.Linq
Imports Belnedex.CadDrawing
Imports Belnedex.DrawingObjects
Imports Belnedex.DrawingObjects.SdoGlobalModule
Imports System.Windows.Forms
Imports Belnedex.Win.Drawing
Imports ST.Common

Partial Public Class TubingSystemConnection

    '#21425 PH2
    Private Sub SetLCTees(ByRef tees As Branch, ByRef inTb As Tube, ByVal inPt As SdoPoint, ByRef outTb1 As Tube, ByVal outPt1 As SdoPoint, ByRef outTb2 As Tube, ByVal outPt2 As SdoPoint)
        ' isExist is set on every path where the tee cannot be placed, and it then triggers
        ' deletion of any existing tee.
        Dim isExist As Boolean = False
        If Not inTb Is Nothing AndAlso Not outTb1 Is Nothing AndAlso Not outTb2 Is Nothing Then
            Dim inP, outP1, outP2 As New SdoPoint
            ' All three tubes must resolve a point from the given end point into their out
            ' variables; if any call fails, the tee is removed.
            If inTb.GetReversePoint(inPt, inP) AndAlso outTb1.GetReversePoint(outPt1, outP1) AndAlso outTb2.GetReversePoint(outPt2, outP2) Then
                ' The tee is valid only when the three resolved points coincide, so two outlets
                ' that meet the inlet at different places delete it.
                If inP.Identical(outP1) AndAlso inP.Identical(outP2) Then
                    If tees Is Nothing Then
                        ' A new branch gets an image shape at the meeting point, and the shape's
                        ' Tag points back to the branch so either can be found from the other.
                        tees = _tubingSystem.Branches.Add()
                        Dim shape As SdoImageShape = _tubingSystem.SpgAddSdoImageShape(_tubingSystem.SdoPage.Shapes, inP, "brancht_top", ObjectTypeKeys.分岐菅, ReservedLayerKeys.Accessories, False)
                        shape.Tag = tees
                        tees.Shape = shape
                    Else
                        ' An existing tee is only moved, which keeps its identity in Branches.
                        tees.Shape.Pin = inP
                    End If
                    inTb.OutItems.Add(tees)
                    tees.InItems.Add(inTb)
                    ' The direction is computed only after the pin is set, because
                    ' SetLCTeesDirection compares the inlet tube's vertices with tees.Shape.Pin.
                    tees.Direction = SetLCTeesDirection(tees, inTb)
                    tees.OutItems.Add(outTb1)
                    outTb1.InItems.Add(tees)
                    tees.OutItems.Add(outTb2)
                    outTb2.InItems.Add(tees)
                Else
                    isExist = True
                End If
            Else
                isExist = True
            End If
        Else
            isExist = True
        End If
        If isExist Then
            ' Deletion needs both the branch and its shape; a branch without a shape is left in
            ' Branches.
            If Not tees Is Nothing AndAlso Not tees.Shape Is Nothing Then
                _tubingSystem.SdoPage.Shapes.Remove(tees.Shape, True)
                _tubingSystem.Branches.Remove(tees)
                tees = Nothing
            End If
        End If
    End Sub

    '#21425 PH2
    Private Sub SetLCTeesDT(ByRef tees As Branch, ByRef inTube As Tube, ByRef dwnTbs As List(Of Tube), ByVal pt As SdoPoint)

        'LargePAC Case (bug 20510)
        If dwnTbs.Count = 2 Then
            ' Unlike SetLCTees, no geometry is checked here: exactly two downstream tubes is
            ' enough, and the tee is pinned at pt.
            If tees Is Nothing Then
                tees = _tubingSystem.Branches.Add()
                Dim shape As SdoImageShape = _tubingSystem.SpgAddSdoImageShape(_tubingSystem.SdoPage.Shapes, pt, "brancht_top", ObjectTypeKeys.分岐菅, ReservedLayerKeys.Accessories, False)
                shape.Tag = tees
                tees.Shape = shape
            Else
                tees.Shape.Pin = pt
            End If
            inTube.OutItems.Add(tees)
            tees.InItems.Add(inTube)
            tees.Direction = SetLCTeesDirection(tees, inTube)
            tees.OutItems.Add(dwnTbs(0))
            dwnTbs(0).InItems.Add(tees)
            tees.OutItems.Add(dwnTbs(1))
            dwnTbs(1).InItems.Add(tees)
        Else
            ' Any other count of downstream tubes, including zero, deletes the existing tee.
            If Not tees Is Nothing AndAlso Not tees.Shape Is Nothing Then
                _tubingSystem.SdoPage.Shapes.Remove(tees.Shape, True)
                _tubingSystem.Branches.Remove(tees)
                tees = Nothing
            End If
        End If
    End Sub

    '#21425 PH2
    Private Function SetLCTeesDirection(br As Branch, tb As Tube) As ManualBranchDirectionKeys
        Dim RtnVal = ManualBranchDirectionKeys.Tees_Top
        Dim pt1 As SdoPoint
        ' The vertex next to the end touching the pin gives the tube's heading. For vertices
        ' (0,0),(0,10),(5,10) with the pin at (0,0), pt1 becomes (0,10); otherwise the
        ' second-to-last vertex is used. The tube needs at least two vertices.
        If tb.Shape.Vertexes.Item(0).Identical(br.Shape.Pin) Then
            pt1 = tb.Shape.Vertexes.Item(1)
        Else
            pt1 = tb.Shape.Vertexes.Item(tb.Shape.Vertexes.Count - 2)
        End If

        ' Cases are tested in order, so a vertical offset wins over a horizontal one. With pt1 at
        ' (0,10) and the pin at (0,0), Y is greater and the result is Tees_Top. If pt1 equals the
        ' pin, the Tees_Top default stays.
        Select Case True
            Case pt1.Y > br.Shape.Pin.Y
                RtnVal = ManualBranchDirectionKeys.Tees_Top
            Case pt1.Y < br.Shape.Pin.Y
                RtnVal = ManualBranchDirectionKeys.Tees_Bottom
            Case pt1.X < br.Shape.Pin.X
                RtnVal = ManualBranchDirectionKeys.Tees_Left
            Case pt1.X > br.Shape.Pin.X
                RtnVal = ManualBranchDirectionKeys.Tees_Right
        End Select
        Return RtnVal
    End Function

    Private Sub RefreshConnectLPAC()
        Dim Idu As IndoorUnit
        Dim isOnDisplay1 As Boolean
        Dim isOnDisplay11 As Boolean
        Dim isOnDisplay13 As Boolean
        Dim isOnDisplay100 As Boolean
        Dim ErrExist As Boolean
        ' The rebuild runs only when large PAC detail exists, and the first indoor unit is the
        ' target of every main tube.
        If Not _tubingSystem.LargePACDetail Is Nothing Then
            Idu = _tubingSystem.IndoorUnits.First

            ' Nothing is cleared or relinked unless the indoor unit has both a shape and a master.
            If Not Idu.Shape Is Nothing AndAlso Not Idu.Master(False) Is Nothing Then
                ' Each of the four layers has its visibility saved before being forced on, and all
                ' four are restored after relinking, whether or not an error was found.
                isOnDisplay1 = _tubingSystem.SdoPage.Layers.Item(_tubingSystem.ConvertToActiveFloorLayerKey(1)).Visible
                _tubingSystem.SdoPage.Layers.Item(_tubingSystem.ConvertToActiveFloorLayerKey(1)).Visible = True
                isOnDisplay13 = _tubingSystem.SdoPage.Layers.Item(ReservedLayerKeys.WidthDimension).Visible
                _tubingSystem.SdoPage.Layers.Item(ReservedLayerKeys.WidthDimension).Visible = True
                isOnDisplay11 = _tubingSystem.SdoPage.Layers.Item(_tubingSystem.ConvertToActiveFloorLayerKey(11)).Visible
                _tubingSystem.SdoPage.Layers.Item(_tubingSystem.ConvertToActiveFloorLayerKey(11)).Visible = True
                isOnDisplay100 = _tubingSystem.SdoPage.Layers.Item(ReservedLayerKeys.Caption).Visible
                _tubingSystem.SdoPage.Layers.Item(ReservedLayerKeys.Caption).Visible = True

                'reset all tubing (null list)
                '-------------------------
                ErrExist = False
                ' Only the first unit of each system has its outgoing links cleared, and a missing
                ' shape on it marks an error.
                For Each pUnit In _tubingSystem.LargePACUnits.Values
                    If pUnit.Units.Any Then
                        Dim ou As OutdoorUnit = pUnit.Units.First
                        ou.OutItems.Clear() '#17951
                        If ou.Shape Is Nothing Then
                            ErrExist = True
                        End If
                    End If
                    With pUnit
                        ' The system's own tubes and branches are cleared here, and any that are
                        ' also in the system-wide collections are cleared again below.
                        For Each tb In .OuTubes
                            tb.InItems.Clear() '#17951
                            tb.OutItems.Clear() '#17951
                        Next

                        For Each br In .OuBranches
                            br.InItems.Clear() '#17951
                            br.OutItems.Clear() '#17951
                        Next

                        'Reset Balance Pipe
                        .BalancePipeSize = 0
                    End With
                Next

                ' A missing shape on any indoor unit marks an error, but clearing continues.
                For Each inunit In _tubingSystem.IndoorUnits
                    inunit.InItems.Clear() '#17951
                    If inunit.Shape Is Nothing Then
                        ErrExist = True
                    End If
                Next

                'Reset Gaz/Liquid SerialIndex
                '#21273 Phase2; Refresh LargePAC yachagmitsuichiUchibun error
                For Each tb In _tubingSystem.Tubes
                    tb.OutItems.Clear() '#17951
                    tb.InItems.Clear() '#17951
                    ' Both base-pipe counters are zeroed before relinking, and every tube with a
                    ' shape is recoloured to the two-way refrigerant colour.
                    tb.BasePipes.Gaz = 0
                    tb.BasePipes.Liquid = 0
                    If tb.Shape Is Nothing Then
                        ErrExist = True
                    Else
                        tb.Shape.LineColor = GlobalModule.SpgDrawingConfig.RefrigerantTube_2way
                    End If
                Next
                'Re-Collect Tubes
                CollectLargePACTubes()

                For Each br In _tubingSystem.Branches
                    br.OutItems.Clear() '#17951
                    br.InItems.Clear() '#17951
                    br.Master = Nothing
                    ' Every branch loses its master and returns to Tees_Top; SetLargePAC_InOut
                    ' sets the master again for the branches it sizes.
                    br.Direction = ManualBranchDirectionKeys.Tees_Top
                    If br.Shape Is Nothing Then
                        ErrExist = True
                    End If
                Next
                For Each hd In _tubingSystem.HeaderJoints
                    hd.OutItems.Clear() '#17951
                    hd.InItems.Clear() '#17951
                    hd.Master = Nothing
                    If hd.Shape Is Nothing Then
                        ErrExist = True
                    End If
                Next

                ' A missing shape on any unit, tube, branch or header leaves every link
                ' cleared and nothing relinked. The four layers are restored on both paths.
                If Not ErrExist Then
                    With _tubingSystem
                        ' Main tubes 1 to 3 pair with systems 1 to 3 and with indoor function
                        ' points 0 to 2, so the indoor shape needs as many function points as
                        ' there are main tubes.
                        If Not .PacMainTube_1 Is Nothing Then
                            SetLargePAC_InOut(.PacMainTube_1, .LargePACUnits(LargePACSysPos.System1))
                            ' The main tube is linked to the indoor unit only when it touches that
                            ' function point, but it is still marked as main and sized either way.
                            If .PacMainTube_1.CheckConnection(Idu.Shape.FunctionPoints(0).Location) Then
                                .PacMainTube_1.OutItems.Add(Idu)
                                Idu.InItems.Add(.PacMainTube_1)
                            End If
                            .PacMainTube_1.IsMainTube = True
                            .SetTubeSize(.PacMainTube_1, False)
                        End If

                        If Not .PacMainTube_2 Is Nothing Then
                            SetLargePAC_InOut(.PacMainTube_2, .LargePACUnits(LargePACSysPos.System2))
                            If .PacMainTube_2.CheckConnection(Idu.Shape.FunctionPoints(1).Location) Then
                                .PacMainTube_2.OutItems.Add(Idu)
                                Idu.InItems.Add(.PacMainTube_2)
                            End If
                            .PacMainTube_2.IsMainTube = True
                            .SetTubeSize(.PacMainTube_2, False)
                        End If

                        If Not .PacMainTube_3 Is Nothing Then
                            SetLargePAC_InOut(.PacMainTube_3, .LargePACUnits(LargePACSysPos.System3))
                            If .PacMainTube_3.CheckConnection(Idu.Shape.FunctionPoints(2).Location) Then
                                .PacMainTube_3.OutItems.Add(Idu)
                                Idu.InItems.Add(.PacMainTube_3)
                            End If
                            .PacMainTube_3.IsMainTube = True
                            .SetTubeSize(.PacMainTube_3, False)
                        End If
                    End With
                End If

                _tubingSystem.SdoPage.Layers.Item(_tubingSystem.ConvertToActiveFloorLayerKey(1)).Visible = isOnDisplay1
                _tubingSystem.SdoPage.Layers.Item(ReservedLayerKeys.WidthDimension).Visible = isOnDisplay13
                _tubingSystem.SdoPage.Layers.Item(_tubingSystem.ConvertToActiveFloorLayerKey(11)).Visible = isOnDisplay11
                _tubingSystem.SdoPage.Layers.Item(ReservedLayerKeys.Caption).Visible = isOnDisplay100
            End If
        End If
    End Sub

    Private Sub CollectLargePACTubes()

        ' Function point i of the first indoor unit is paired with LargePACUnits(i). A tube
        ' touching either that point or the first function point of the system's first outdoor
        ' unit is given index i.
        If _tubingSystem.IndoorUnits.Any Then
            Dim indoorUnit As IndoorUnit = _tubingSystem.IndoorUnits.First
            If Not indoorUnit.Shape Is Nothing Then
                Dim shape As SdoShape = indoorUnit.Shape
                For i = 0 To shape.FunctionPoints.Count - 1
                    Dim fp As SdoPoint = shape.FunctionPoints(i).Location
                    Dim outdoorUnit As OutdoorUnit = Nothing
                    If _tubingSystem.LargePACUnits(i).Units.Any Then
                        outdoorUnit = _tubingSystem.LargePACUnits(i).Units.First
                    End If
                    If Not outdoorUnit Is Nothing AndAlso Not outdoorUnit.Shape Is Nothing Then
                        ' Tubes are scanned only when there are more than i of them. The scan
                        ' stops at the first touching tube, whether or not its index had to
                        ' change.
                        If _tubingSystem.Tubes.Count > i Then
                            For Each tb In _tubingSystem.Tubes
                                If tb.CheckConnection(fp) OrElse tb.CheckConnection(outdoorUnit.Shape.FunctionPoints(0).Location) Then
                                    If tb.IndexOf = i Then
                                        Exit For
                                    Else
                                        tb.SetIndex(i)
                                        Exit For
                                    End If
                                End If
                            Next
                        End If
                    End If
                Next
            End If
        End If

    End Sub

    'LargePAC Connection
    Private Sub SetLargePAC_InOut(ByRef mainTb As Tube, ByRef pUnit As TubingSystem.LargePACunit)
        ' Any nonzero unit count counts as true, so an empty system does nothing.
        If pUnit.Units.Count Then
            If _tubingSystem.Branches.Any Then
                ' Every branch in the whole tubing system is deleted with its shape on each call.
                ' The loop runs backwards so RemoveAt does not shift entries still to be visited.
                For i = _tubingSystem.Branches.Count - 1 To 0 Step -1
                    Dim br As Branch = _tubingSystem.Branches.ItemAt(i)
                    If Not br.Shape Is Nothing Then
                        _tubingSystem.SdoPage.Shapes.Remove(br.Shape, True)
                    End If
                    _tubingSystem.Branches.RemoveAt(i)
                Next
            End If

            Dim ou As OutdoorUnit = pUnit.Units.ItemAt(0)
            ' Linking goes ahead when the first outdoor unit has no shape or its pin touches the
            ' main tube; otherwise the method exits before any linking or sizing.
            If ou.Shape Is Nothing OrElse mainTb.CheckConnection(ou.Shape.Pin) Then
                'ok
            Else
                Exit Sub
            End If

            Select Case pUnit.Units.Count
                Case 1
                    ' A single unit feeds the main tube directly, with no outdoor branch between
                    ' them.
                    ou.OutItems.Add(mainTb)
                    mainTb.InItems.Add(ou)
                    '2533 FT 1Unit Only dont have OutdoorBranch outlook 
                Case 2
                    ' Two units need exactly two tubes and one branch. Unit 1 feeds tube 1 and
                    ' unit 2 feeds tube 2, both tubes join the branch, and the branch feeds the
                    ' main tube. Other counts leave the system unlinked, but sizing below still
                    ' runs.
                    If pUnit.OuTubes.Count = 2 AndAlso pUnit.OuBranches.Count = 1 Then
                        Dim ou2 As OutdoorUnit = pUnit.Units.ItemAt(1)
                        Dim tb1 As Tube = pUnit.OuTubes.ItemAt(0)
                        Dim tb2 As Tube = pUnit.OuTubes.ItemAt(1)
                        Dim br As Branch = pUnit.OuBranches.First
                        ou.OutItems.Add(tb1)
                        ou2.OutItems.Add(tb2)
                        tb1.InItems.Add(ou)
                        tb1.OutItems.Add(br)
                        tb2.InItems.Add(ou2)
                        tb2.OutItems.Add(br)
                        br.InItems.Add(tb1)
                        br.InItems.Add(tb2)
                        br.OutItems.Add(mainTb)
                        mainTb.InItems.Add(br)
                    End If
                Case 3
                    ' Three units need four tubes and two branches. Units 2 and 3 feed tubes 2 and
                    ' 3 into branch 2. Branch 2 feeds tube 4 into branch 1, which also takes unit
                    ' 1 through tube 1 and feeds the main tube.
                    If pUnit.OuTubes.Count = 4 AndAlso pUnit.OuBranches.Count = 2 Then
                        Dim ou2 As OutdoorUnit = pUnit.Units.ItemAt(1)
                        Dim ou3 As OutdoorUnit = pUnit.Units.ItemAt(2)
                        Dim tb1 As Tube = pUnit.OuTubes.ItemAt(0)
                        Dim tb2 As Tube = pUnit.OuTubes.ItemAt(1)
                        Dim tb3 As Tube = pUnit.OuTubes.ItemAt(2)
                        Dim tb4 As Tube = pUnit.OuTubes.ItemAt(3)
                        Dim br1 As Branch = pUnit.OuBranches.ItemAt(0)
                        Dim br2 As Branch = pUnit.OuBranches.ItemAt(1)
                        ou.OutItems.Add(tb1)
                        ou2.OutItems.Add(tb2)
                        ou3.OutItems.Add(tb3)
                        tb1.InItems.Add(ou)
                        tb1.OutItems.Add(br1)
                        tb2.InItems.Add(ou2)
                        tb2.OutItems.Add(br2)
                        tb3.InItems.Add(ou3)
                        tb3.OutItems.Add(br2)
                        tb4.InItems.Add(br2)
                        tb4.OutItems.Add(br1)
                        br1.InItems.Add(tb1)
                        br1.InItems.Add(tb4)
                        br1.OutItems.Add(mainTb)
                        br2.InItems.Add(tb2)
                        br2.InItems.Add(tb3)
                        br2.OutItems.Add(tb4)
                        mainTb.InItems.Add(br1)
                    End If
            End Select

            '2134 Set TubeSize Connect LPAC
            '----------------------------
            For Each tb In pUnit.OuTubes
                ' The second argument is true only for a tube whose index is 3.
                _tubingSystem.SetTubeSize(tb, (tb.IndexOf = 3)) 'Bug 22444
            Next

            For Each br In pUnit.OuBranches
                ' Branch size comes from the cooling capacity of the outdoor units above the
                ' branch, in both horsepower and kW. It therefore depends on the links made above,
                ' and its result becomes the branch's master.
                Dim capacityHp = GetTopConnectedOutdoorUnitsCapacity(br, CapacityKinds.ByHorsePower, CoolHeatKeys.冷房, Nothing)
                Dim capacityKW = GetTopConnectedOutdoorUnitsCapacity(br, CapacityKinds.BykW, CoolHeatKeys.冷房, Nothing)
                br.Master = _tubingSystem.SetBranchSize(br, capacityHp, CDec(capacityKW), True)
            Next
        End If
    End Sub
End Class
