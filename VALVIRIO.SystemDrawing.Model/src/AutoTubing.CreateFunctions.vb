' Builds automatic tubing layouts on the drawing page held by _ts. Each routine first calls
' _ts.ClearTubingObjects(False), then places or reads unit shapes and passes consecutive point
' pairs to ConnectVertices to form the tube routes. CreateLC and CreateCustom share one geometry:
' indoor units sit 200 apart in X and 200 lower in Y than the outdoor pin, and the integer value
' of _ts.LcType gives both the unit count and the layout (single run, twin branch, three-way
' header, or two-level double twin). CreateIMS pairs outdoor function points with indoor pins by
' index, and CreateLargePAC routes one indoor unit to the first unit of each of up to three
' outdoor systems.
Imports VALVIRIO.SystemDrawing.Model.GlobalModule
Imports Belnedex.DrawingObjects

Partial Public Class AutoTubing

#Region "オートチューブ作成関数"
    ''' <summary>
    ''' 集中型ビルマルチを作成します。
    ''' </summary>
    ''' <returns></returns>
    Public Function CreateLC() As Boolean

        ' Tubing objects are cleared before anything is placed. p0 is the typical outdoor unit's
        ' pin and every point below is measured from it, so that outdoor unit must already have a
        ' shape.
        _ts.ClearTubingObjects(False)
        Dim p0 As SdoPoint = _ts.OutdoorUnits.Typical.Shape.Pin
        Dim lstpt As New List(Of SdoPoint)
        ' The loop runs as many times as the integer value of _ts.LcType, and each Case below only
        ' draws when lstpt holds its expected count. A layout therefore draws nothing unless its
        ' enum value equals its unit count. Unit i sits at (p0.X + 200*i, p0.Y - 200), so with p0
        ' = (0, 1000) the first two units land at (200, 800) and (400, 800).
        For i As Integer = 1 To _ts.LcType
            Dim pt As SdoPoint = p0
            pt.X += 200 * i
            pt.Y -= 200

            '室内機作成
            Dim myIndoor As IndoorUnit = _ts.IndoorUnits.Add
            ' Each new unit is given the first entry of FixedDatas.IndoorUnits as its master.
            myIndoor.Master(False) = FixedDatas.IndoorUnits(0)
            Dim s As String = myIndoor.Master(False).ImageViewName(_ts.Document.Properties.ShowTopView)
            ' When the master gives an empty image name for the current top-view setting, the
            ' division master's name is tried instead. If there is no division master, the empty
            ' name is passed on unchanged.
            If s.Length <= 0 Then
                If myIndoor.MasterDivision IsNot Nothing Then
                    s = myIndoor.MasterDivision.ImageViewName(_ts.Document.Properties.ShowTopView)
                End If
            End If
            Dim sdoImg As SdoImageShape = _ts.SpgAddSdoImageShape(_ts.SdoPage.Shapes,
                                                                  pt, s, ObjectTypeKeys.室内機,
                                                                  ReservedLayerKeys.Unit, False)
            ' The shape's Tag and the unit's Shape point at each other. The selection loop at the
            ' end reaches each unit's shape through this link.
            sdoImg.Tag = myIndoor
            myIndoor.Shape = sdoImg
            sdoImg.Refresh()

            ' lstpt keeps the unit positions in creation order, and the layouts index it directly,
            ' so index 0 is the unit nearest p0 in X.
            lstpt.Add(pt)
        Next

        Select Case _ts.LcType
            Case LCType.SplitSingle
                If lstpt.Count = 1 Then
                    Dim p1 As SdoPoint
                    ' In the single layout the route leaves p0, moves _returnOffset10 toward
                    ' smaller Y, then goes to a point _returnOffset10 past the unit toward larger
                    ' Y, then into the unit. With p0 = (0, 1000) and the unit at (200, 800), the
                    ' points are (0, 1000 - _returnOffset10) and (200, 800 + _returnOffset10).
                    p1 = p0 : p1.Y -= _returnOffset10
                    ConnectVertices(p0, p1)
                    Dim p2 As SdoPoint
                    p2 = lstpt(0) : p2.Y += _returnOffset10
                    ConnectVertices(p1, p2)
                    ConnectVertices(p2, lstpt(0))
                End If
            Case LCType.SplitTwin
                If lstpt.Count = 2 Then

                    Dim p1 As SdoPoint
                    ' In the twin layout the trunk drops 80 in Y and runs 300 in X, which puts it
                    ' at p0.X + 300, midway between the units at +200 and +400. It then moves
                    ' _returnOffset3 further in -Y to pt_b, where the branch image is placed.
                    p1 = p0 : p1.Y -= 80 'sizeHInter 80
                    ConnectVertices(p0, p1)

                    Dim p2 As SdoPoint
                    p2 = p1 : p2.X += 300
                    ConnectVertices(p1, p2)

                    Dim pt_b As SdoPoint
                    pt_b = p2 : pt_b.Y -= _returnOffset3 'sizeHExc3 30
                    ConnectVertices(p2, pt_b)

                    Dim p20 As SdoPoint
                    ' Each unit gets a stub _returnOffset9 toward larger Y, and the two stub ends
                    ' are joined. The resulting bar spans X from p0.X + 200 to p0.X + 400, centred
                    ' on the branch column at +300.
                    p20 = lstpt(0) : p20.Y += _returnOffset9 'sizeHIU 90
                    ConnectVertices(p20, lstpt(0))

                    Dim p21 As SdoPoint
                    p21 = lstpt(1) : p21.Y += _returnOffset9 'sizeHIU 90
                    ConnectVertices(p21, lstpt(1))

                    ConnectVertices(p20, p21)

                    ' A Branch is added to _ts.Branches and its image is placed at the trunk end
                    ' pt_b. The branch and its image are cross-linked through Tag and Shape, the
                    ' same way the units are.
                    Dim myBr As Branch = _ts.Branches.Add
                    Dim sdoBr As SdoImageShape = _ts.SpgAddSdoImageShape(_ts.SdoPage.Shapes,
                                                                         pt_b, "brancht_top", ObjectTypeKeys.分岐菅,
                                                                         ReservedLayerKeys.Accessories, False)
                    sdoBr.Tag = myBr
                    myBr.Shape = sdoBr
                End If
            Case LCType.SplitTriple
                If lstpt.Count = 3 Then

                    Dim p1 As SdoPoint
                    ' In the triple layout the trunk drops 80 and runs 380 in X. The header image
                    ' is placed at p1.X + 400 and a further 5 toward -Y. With the units at +200,
                    ' +400 and +600, the header lines up in X with the middle unit.
                    p1 = p0 : p1.Y -= 80 'sizeHInter 80
                    ConnectVertices(p0, p1)

                    Dim p11 As SdoPoint
                    p11 = p1 : p11.X += 380
                    ConnectVertices(p1, p11)

                    Dim pt_h As SdoPoint
                    pt_h = p1 : pt_h.X += 400 'sizeHD 400
                    pt_h.Y -= 5
                    Dim mh As HeaderJoint = _ts.HeaderJoints.Add
                    mh.Direction = HeaderJointDirectionKeys.down
                    Dim shapeHead As SdoImageShape = _ts.SpgAddSdoImageShape(_ts.SdoPage.Shapes,
                                                                             pt_h, "tc_header3_d", ObjectTypeKeys.ヘッダー,
                                                                             ReservedLayerKeys.Accessories, False)
                    mh.Shape = shapeHead
                    shapeHead.Tag = mh

                    ' Header function points 2, 3 and 4 serve as the route ends for the first,
                    ' second and third unit, so the "tc_header3_d" image must expose at least five
                    ' function points. These locations are read before Refresh is called.
                    Dim f_1 As SdoPoint = shapeHead.FunctionPoints(2).Location
                    Dim f_2 As SdoPoint = shapeHead.FunctionPoints(3).Location
                    Dim f_3 As SdoPoint = shapeHead.FunctionPoints(4).Location
                    shapeHead.Refresh()

                    Dim p20 As SdoPoint
                    ' Each outer unit is reached through two corners. The route runs from the
                    ' header point along Y to the level of p20 (80 past the unit in +Y), then
                    ' along X to the unit's column, then into the unit. The middle unit is joined
                    ' straight from f_2 with no corner point.
                    p20 = lstpt(0) : p20.Y += 80
                    ConnectVertices(p20, lstpt(0))

                    Dim p21 As SdoPoint = p20
                    p21.X = f_1.X
                    ConnectVertices(p21, p20)
                    ConnectVertices(f_1, p21)

                    ConnectVertices(f_2, lstpt(1))

                    Dim p30 As SdoPoint
                    p30 = lstpt(2) : p30.Y += 80
                    ConnectVertices(p30, lstpt(2))

                    Dim p31 As SdoPoint = p30
                    p31.X = f_3.X
                    ConnectVertices(p31, p30)
                    ConnectVertices(f_3, p31)
                End If

            Case LCType.SplitDoubleTwin
                If lstpt.Count = 4 Then

                    Dim p1 As SdoPoint
                    ' In the double-twin layout the trunk drops _returnOffset6, runs 500 in X and
                    ' moves _returnOffset3 in -Y to pb1, where the first branch sits. With units
                    ' at +200, +400, +600 and +800, pb1 lands at +500.
                    p1 = p0 : p1.Y -= _returnOffset6 'sizeHInter 60
                    ConnectVertices(p0, p1)

                    Dim p2 As SdoPoint
                    p2 = p1 : p2.X += 500 'sizeWExc 500
                    ConnectVertices(p1, p2)


                    Dim pb1 As SdoPoint
                    pb1 = p2 : pb1.Y -= _returnOffset3 'sizeHExc3 30
                    ConnectVertices(p2, pb1)

                    '1 ブランチ

                    Dim pb11 As SdoPoint
                    ' pb11 and pb12 lie 200 to either side of pb1, at +300 and +700, which is
                    ' midway over each unit pair. Each of them then rises a further _returnOffset3
                    ' to the spot where a second-level branch is placed.
                    pb11 = pb1 : pb11.X -= 200 'sizeW2/2
                    Dim pb12 As SdoPoint
                    pb12 = pb1 : pb12.X += 200 'sizeW2/2
                    ConnectVertices(pb11, pb12)

                    ConnectVertices(pb11, New SdoPoint(pb11.X, pb11.Y - _returnOffset3)) 'sizeHExc3 30
                    ConnectVertices(pb12, New SdoPoint(pb12.X, pb12.Y - _returnOffset3)) 'sizeHExc3 30

                    '2 ブランチ

                    Dim lstp2 As New List(Of SdoPoint)
                    ' Each unit gets an 80 stub toward +Y. Stubs 0 and 1 are joined, as are stubs
                    ' 2 and 3, giving one bar per pair beneath pb11 and pb12.
                    For Each p As SdoPoint In lstpt
                        Dim p20 As SdoPoint
                        p20 = p : p20.Y += 80
                        ConnectVertices(p20, p)
                        lstp2.Add(p20)
                    Next

                    ConnectVertices(lstp2(0), lstp2(1))
                    ConnectVertices(lstp2(2), lstp2(3))


                    ' Three branches are added in order: first at pb1, then at the raised ends
                    ' above pb11 and pb12. These positions repeat the riser end points computed
                    ' above, so each branch sits on the end of its riser.
                    Dim myBr As Branch = _ts.Branches.Add
                    Dim shape As SdoImageShape = _ts.SpgAddSdoImageShape(_ts.SdoPage.Shapes,
                                                                         pb1, "brancht_top", ObjectTypeKeys.分岐菅,
                                                                         ReservedLayerKeys.Accessories, False)
                    shape.Tag = myBr
                    myBr.Shape = shape
                    shape.Refresh()

                    myBr = _ts.Branches.Add
                    shape = _ts.SpgAddSdoImageShape(_ts.SdoPage.Shapes,
                                                    New SdoPoint(pb11.X, pb11.Y - _returnOffset3), "brancht_top", ObjectTypeKeys.分岐菅,
                                                    ReservedLayerKeys.Accessories, False)
                    shape.Tag = myBr
                    myBr.Shape = shape
                    shape.Refresh()

                    myBr = _ts.Branches.Add
                    shape = _ts.SpgAddSdoImageShape(_ts.SdoPage.Shapes,
                                                    New SdoPoint(pb12.X, pb12.Y - _returnOffset3), "brancht_top", ObjectTypeKeys.分岐菅,
                                                    ReservedLayerKeys.Accessories, False)
                    shape.Tag = myBr
                    myBr.Shape = shape
                    shape.Refresh()
                End If
        End Select


        ' With more than one indoor unit, the selection is cleared, filled with every indoor
        ' unit's shape, and cleared again. SetControlWiringGroupKey therefore runs with exactly
        ' those shapes selected, and nothing stays selected afterwards. Every unit in
        ' _ts.IndoorUnits must have a shape at this point.
        If _ts.IndoorUnits.Count > 1 Then
            _ts.SdoPage.Selection.Clear()
            For Each indoorUnit As IndoorUnit In _ts.IndoorUnits
                _ts.SdoPage.Selection.Add(indoorUnit.Shape)
            Next
            _ts.SetControlWiringGroupKey(False)
            _ts.SdoPage.Selection.Clear()
        End If

        ' Every path through this method returns True.
        Return True

    End Function

    ''' <summary>
    ''' オートチューブ（カスタム CO GR CSP PVE）
    ''' </summary>
    ''' <param name="FlwOptNoReset"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function CreateCustom(Optional ByVal FlwOptNoReset As Boolean = False) As Boolean

        ' Returns False before anything is cleared when either unit collection is empty. Unlike
        ' CreateLC, existing indoor units are reused rather than added.
        If _ts.OutdoorUnits.Any = False OrElse _ts.IndoorUnits.Any = False Then Return False

        _ts.ClearTubingObjects(False)

        '室外機作成
        Dim myOutdoor As OutdoorUnit = _ts.OutdoorUnits.Typical
        If myOutdoor.Shape Is Nothing Then
            ' A typical outdoor unit without a shape gets one at X = _returnOffset10 and Y =
            ' 200*CanvasBlockCount_Y - 100, so 5 blocks give Y = 900. Its pin then becomes p0 for
            ' the layout.
            Dim pt As New SdoPoint(_returnOffset10, 200 * _ts.CanvasBlockCount_Y - 100) 'sizeHoff 100
            Dim s As String = myOutdoor.Master.ImageViewName(_ts.Document.Properties.ShowTopView)
            Dim sdoImg As SdoImageShape = _ts.SpgAddSdoImageShape(_ts.SdoPage.Shapes,
                                                                  pt, s, ObjectTypeKeys.室外機,
                                                                  ReservedLayerKeys.Unit, False)
            sdoImg.Tag = myOutdoor
            myOutdoor.Shape = sdoImg
            sdoImg.Refresh()
        End If
        Dim myOutdoorPin As SdoPoint = myOutdoor.Shape.Pin

        Dim p0 As SdoPoint = myOutdoorPin
        Dim lstpt As New List(Of SdoPoint)
        For i As Integer = 1 To _ts.LcType
            Dim pt As SdoPoint = p0
            pt.X += 200 * i
            pt.Y -= 200

            '室内機作成
            Dim myIndoor As IndoorUnit = _ts.IndoorUnits(i)
            Dim s As String = myIndoor.Master(False).ImageViewName(_ts.Document.Properties.ShowTopView)
            If s.Length <= 0 Then
                If myIndoor.MasterDivision IsNot Nothing Then
                    s = myIndoor.MasterDivision.ImageViewName(_ts.Document.Properties.ShowTopView)
                End If
            End If
            Dim sdoImg As SdoImageShape = _ts.SpgAddSdoImageShape(_ts.SdoPage.Shapes,
                                                                  pt, s, ObjectTypeKeys.室内機,
                                                                  ReservedLayerKeys.Unit, False)
            sdoImg.Tag = myIndoor
            myIndoor.Shape = sdoImg
            sdoImg.Refresh()

            lstpt.Add(pt)
        Next

        Select Case _ts.LcType

            Case LCType.SplitSingle

                If lstpt.Count = 1 Then
                    Dim p1 As SdoPoint
                    ' The single layout follows the same route as in CreateLC: p0, then
                    ' _returnOffset10 toward -Y, then _returnOffset10 past the unit toward +Y,
                    ' then into the unit.
                    p1 = p0 : p1.Y -= _returnOffset10 'sizeHInter 100
                    ConnectVertices(p0, p1)

                    Dim p2 As SdoPoint
                    p2 = lstpt(0) : p2.Y += _returnOffset10 'sizeHInter 100
                    ConnectVertices(p1, p2)
                    ConnectVertices(p2, lstpt(0))
                End If

            Case LCType.SplitTwin

                If lstpt.Count = 2 Then

                    'HorTee
                    Dim p1 As SdoPoint
                    p1 = p0 : p1.Y -= 80 'sizeHInter 80
                    ConnectVertices(p0, p1)

                    Dim p11 As SdoPoint
                    ' The twin trunk again ends at p0.X + 300, midway between units at +200 and
                    ' +400, and the branch image is placed on p2, the end of its _returnOffset3
                    ' riser.
                    p11 = p1 : p11.X += 300
                    ConnectVertices(p1, p11)

                    Dim p2 As SdoPoint
                    p2 = p11 : p2.Y -= _returnOffset3 'sizeHExc3 30
                    ConnectVertices(p11, p2)

                    Dim p20 As SdoPoint
                    p20 = lstpt(0) : p20.Y += _returnOffset9 'sizeHIU 90
                    ConnectVertices(p20, lstpt(0))

                    Dim p21 As SdoPoint
                    p21 = lstpt(1) : p21.Y += _returnOffset9 'sizeHIU 90
                    ConnectVertices(p21, lstpt(1))

                    ConnectVertices(p20, p21)

                    Dim myBr As Branch = _ts.Branches.Add
                    Dim sdoBr As SdoImageShape = _ts.SpgAddSdoImageShape(_ts.SdoPage.Shapes,
                                                                         p2, "brancht_top", ObjectTypeKeys.分岐菅,
                                                                         ReservedLayerKeys.Accessories, False)
                    sdoBr.Tag = myBr
                    myBr.Shape = sdoBr
                End If

            Case LCType.SplitTriple

                If lstpt.Count = 3 Then

                    Dim p1 As SdoPoint
                    p1 = p0 : p1.Y -= 80 'sizeHInter 80
                    ConnectVertices(p0, p1)

                    Dim p2 As SdoPoint
                    ' The trunk ends at p1.X + 380, while the header is placed at +400 and shifted
                    ' 5 in -Y, so the trunk stops 20 short of the header's placement point in X.
                    p2 = p1 : p2.X += 380 'sizeWExc 380
                    ConnectVertices(p1, p2)

                    Dim pt_h As SdoPoint
                    pt_h = p1 : pt_h.X += 400 'sizeHD 400
                    pt_h.Y -= 5
                    Dim mh As HeaderJoint = _ts.HeaderJoints.Add
                    mh.Direction = HeaderJointDirectionKeys.down
                    Dim shapeHead As SdoImageShape = _ts.SpgAddSdoImageShape(_ts.SdoPage.Shapes,
                                                                             pt_h, "tc_header3_d", ObjectTypeKeys.ヘッダー,
                                                                             ReservedLayerKeys.Accessories, False)
                    mh.Shape = shapeHead
                    shapeHead.Tag = mh

                    Dim f_1 As SdoPoint = shapeHead.FunctionPoints(2).Location
                    Dim f_2 As SdoPoint = shapeHead.FunctionPoints(3).Location
                    Dim f_3 As SdoPoint = shapeHead.FunctionPoints(4).Location
                    shapeHead.Refresh()

                    Dim p20 As SdoPoint
                    p20 = lstpt(0) : p20.Y += 80 'sizeHInter 80
                    ConnectVertices(p20, lstpt(0))

                    Dim p21 As SdoPoint = p20
                    p21.X = f_1.X
                    ConnectVertices(p21, p20)
                    ConnectVertices(f_1, p21)

                    ConnectVertices(f_2, lstpt(1))

                    Dim p30 As SdoPoint
                    p30 = lstpt(2) : p30.Y += 80 'sizeHInter 80
                    ConnectVertices(p30, lstpt(2))

                    Dim p31 As SdoPoint = p30
                    p31.X = f_3.X
                    ConnectVertices(p31, p30)
                    ConnectVertices(f_3, p31)
                End If

            Case LCType.SplitDoubleTwin

                If lstpt.Count = 4 Then

                    Dim p1 As SdoPoint
                    p1 = p0 : p1.Y -= _returnOffset6 'sizeHInter 60
                    ConnectVertices(p0, p1)

                    Dim p2 As SdoPoint
                    ' The numbers match CreateLC: pb1 lands at p0.X + 500, between the pair
                    ' midpoints at +300 and +700 where the second-level branches go.
                    p2 = p1 : p2.X += 500
                    ConnectVertices(p1, p2)


                    Dim pb1 As SdoPoint
                    pb1 = p2 : pb1.Y -= _returnOffset3
                    ConnectVertices(p2, pb1)

                    '1 ブランチ

                    Dim pb11 As SdoPoint
                    pb11 = pb1 : pb11.X -= 200 'sizeW2/2
                    Dim pb12 As SdoPoint
                    pb12 = pb1 : pb12.X += 200 'sizeW2/2
                    ConnectVertices(pb11, pb12)

                    ConnectVertices(pb11, New SdoPoint(pb11.X, pb11.Y - _returnOffset3))
                    ConnectVertices(pb12, New SdoPoint(pb12.X, pb12.Y - _returnOffset3))

                    '2 ブランチ

                    Dim lstp2 As New List(Of SdoPoint)
                    For Each p As SdoPoint In lstpt
                        Dim p20 As SdoPoint
                        p20 = p : p20.Y += 80
                        ConnectVertices(p20, p)
                        lstp2.Add(p20)
                    Next

                    ConnectVertices(lstp2(0), lstp2(1))
                    ConnectVertices(lstp2(2), lstp2(3))


                    Dim myBr As Branch = _ts.Branches.Add
                    Dim shape As SdoImageShape = _ts.SpgAddSdoImageShape(_ts.SdoPage.Shapes,
                                                                         pb1, "brancht_top", ObjectTypeKeys.分岐菅,
                                                                         ReservedLayerKeys.Accessories, False)
                    shape.Tag = myBr
                    myBr.Shape = shape
                    shape.Refresh()

                    myBr = _ts.Branches.Add
                    shape = _ts.SpgAddSdoImageShape(_ts.SdoPage.Shapes,
                                                    New SdoPoint(pb11.X, pb11.Y - _returnOffset3), "brancht_top", ObjectTypeKeys.分岐菅,
                                                    ReservedLayerKeys.Accessories, False)
                    shape.Tag = myBr
                    myBr.Shape = shape
                    shape.Refresh()

                    myBr = _ts.Branches.Add
                    shape = _ts.SpgAddSdoImageShape(_ts.SdoPage.Shapes,
                                                    New SdoPoint(pb12.X, pb12.Y - _returnOffset3), "brancht_top", ObjectTypeKeys.分岐菅,
                                                    ReservedLayerKeys.Accessories, False)
                    shape.Tag = myBr
                    myBr.Shape = shape
                    shape.Refresh()
                End If

        End Select


        If _ts.IndoorUnits.Count > 1 Then
            _ts.SdoPage.Selection.Clear()
            For Each indoorUnit As IndoorUnit In _ts.IndoorUnits
                _ts.SdoPage.Selection.Add(indoorUnit.Shape)
            Next
            ' FlwOptNoReset is passed through to SetControlWiringGroupKey, whereas CreateLC always
            ' passes False.
            _ts.SetControlWiringGroupKey(FlwOptNoReset)
            _ts.SdoPage.Selection.Clear()
        End If

        ' True is returned whenever both unit collections were non-empty.
        Return True
    End Function

    ''' <summary>
    ''' IMS室外専用 or 中継機型回収キャビネット用オートチューブ作成
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function CreateIMS() As Boolean

        ' Clearing happens before the outdoor-count check, so a False result still leaves the page
        ' without tubing objects.
        _ts.ClearTubingObjects(False)
        If _ts.OutdoorUnits.Count <= 0 Then Return False
        Dim myOutdoor As OutdoorUnit = _ts.OutdoorUnits.Typical

        Dim lstpt As New List(Of SdoPoint)
        ' Route starts come from the typical outdoor unit's function points and route ends from
        ' the indoor pins, both in collection order. The typical unit and every indoor unit must
        ' have a shape.
        For Each fp As SdoFunctionPoint In myOutdoor.Shape.FunctionPoints
            lstpt.Add(fp.Location)
        Next

        Dim lstpt2 As New List(Of SdoPoint)
        For Each myUnit As IndoorUnit In _ts.IndoorUnits
            lstpt2.Add(myUnit.Shape.Pin)
        Next

        ' Only the smaller of the two counts is routed, so surplus points on either side stay
        ' unconnected. With no indoor units nothing is drawn and True is still returned.
        For i As Integer = 0 To Math.Min(lstpt.Count, lstpt2.Count) - 1
            ' Each route is an L through the corner (indoor X, outdoor Y). For an outdoor point
            ' (100, 500) and an indoor pin (300, 200), the corner is (300, 500), so the route runs
            ' along X first and then along Y.
            Dim newPt As New SdoPoint(lstpt2(i).X, lstpt(i).Y)
            ConnectVertices(lstpt(i), newPt)
            ConnectVertices(newPt, lstpt2(i))
        Next

        Return True
    End Function


    ''' <summary>
    ''' 大型PAC用オートチューブ作成
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function CreateLargePAC() As Boolean

        _ts.ClearTubingObjects(False)
        ' A missing LargePACDetail returns False, but only after the tubing has already been
        ' cleared.
        If _ts.LargePACDetail Is Nothing Then Return False

        ' Routing happens only when there is exactly one indoor unit; any other count draws
        ' nothing and still returns True.
        If _ts.IndoorUnits.Count = 1 Then

            Dim sdoImg As SdoImageShape = _ts.IndoorUnits.First.Shape

            '室内機のファンクションポイントを再設定
            _ts.Drawing.RefreshUnitFunctionPoints(InputModeTypes.冷媒配管)


            ' SystemCount decides how many outdoor systems are routed, and values other than 1, 2
            ' or 3 draw nothing. Every function point read below is taken after the refresh done
            ' for the 冷媒配管 input mode.
            Dim unitSysNum As Integer = _ts.LargePACDetail.SystemCount

            Select Case unitSysNum
                Case 1
                    ' Each system is routed to the first unit of its LargePACUnits entry. A system
                    ' whose first unit has no shape is skipped.
                    Dim myOutdoor As OutdoorUnit = _ts.LargePACUnits(LargePACSysPos.System1).Units.First
                    If myOutdoor.Shape Is Nothing Then Exit Select
                    ' With one system, indoor function point 0 is joined straight to the outdoor
                    ' pin with no corner points.
                    ConnectVertices(sdoImg.FunctionPoints(0).Location, myOutdoor.Shape.Pin)

                Case 2
                    Dim myOutdoor As OutdoorUnit = _ts.LargePACUnits(LargePACSysPos.System1).Units.First
                    If myOutdoor.Shape IsNot Nothing Then
                        Dim p1 As SdoPoint
                        ' Indoor function point i serves system i + 1. The route steps
                        ' _returnOffset10 in +X, runs along Y to the pin's level, then along X
                        ' into the pin. For point (500, 300) and pin (900, 100), the corners are
                        ' (500 + _returnOffset10, 300) and (500 + _returnOffset10, 100).
                        p1 = sdoImg.FunctionPoints(0).Location : p1.X += _returnOffset10 'sizeWExc 100
                        ConnectVertices(sdoImg.FunctionPoints(0).Location, p1)

                        Dim p2 As SdoPoint
                        p2 = myOutdoor.Shape.Pin : p2.X = p1.X
                        ConnectVertices(p1, p2)
                        ConnectVertices(p2, myOutdoor.Shape.Pin)
                    End If

                    Dim myOutdoor2 As OutdoorUnit = _ts.LargePACUnits(LargePACSysPos.System2).Units.First
                    ' This Exit Select skips only system 2, because system 1 has already been
                    ' routed.
                    If myOutdoor2.Shape Is Nothing Then Exit Select
                    Dim pp1 As SdoPoint
                    pp1 = sdoImg.FunctionPoints(1).Location : pp1.X += _returnOffset10 'sizeWExc 100
                    ConnectVertices(sdoImg.FunctionPoints(1).Location, pp1)

                    Dim pp2 As SdoPoint
                    pp2 = myOutdoor2.Shape.Pin : pp2.X = pp1.X
                    ConnectVertices(pp1, pp2)
                    ConnectVertices(pp2, myOutdoor2.Shape.Pin)

                Case 3
                    Dim myOutdoor As OutdoorUnit = _ts.LargePACUnits(LargePACSysPos.System1).Units.First
                    If myOutdoor.Shape IsNot Nothing Then
                        Dim p1 As SdoPoint
                        p1 = sdoImg.FunctionPoints(0).Location : p1.X += _returnOffset10 'sizeWExc 100
                        ConnectVertices(sdoImg.FunctionPoints(0).Location, p1)

                        Dim p2 As SdoPoint
                        p2 = myOutdoor.Shape.Pin : p2.X = p1.X
                        ConnectVertices(p1, p2)
                        ConnectVertices(p2, myOutdoor.Shape.Pin)
                    End If

                    Dim myOutdoor2 As OutdoorUnit = _ts.LargePACUnits(LargePACSysPos.System2).Units.First
                    If myOutdoor2.Shape IsNot Nothing Then
                        ' In the three-system case, system 2 is joined straight from function
                        ' point 1 to its pin, without the X step used for systems 1 and 3.
                        ConnectVertices(sdoImg.FunctionPoints(1).Location, myOutdoor2.Shape.Pin)                'ロータリーならsizeWExcは無し
                    End If

                    Dim myOutdoor3 As OutdoorUnit = _ts.LargePACUnits(LargePACSysPos.System3).Units.First
                    If myOutdoor3.Shape IsNot Nothing Then
                        Dim p21 As SdoPoint
                        p21 = sdoImg.FunctionPoints(2).Location : p21.X += _returnOffset10 'sizeWExc 100
                        ConnectVertices(sdoImg.FunctionPoints(2).Location, p21)

                        Dim p22 As SdoPoint
                        p22 = myOutdoor3.Shape.Pin : p22.X = p21.X
                        ConnectVertices(p21, p22)
                        ConnectVertices(p22, myOutdoor3.Shape.Pin)
                    End If

            End Select
        End If

        ' Returns True however many systems were actually routed.
        Return True
    End Function
#End Region

End Class
