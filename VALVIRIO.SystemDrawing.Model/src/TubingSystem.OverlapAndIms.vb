' Geometry, wiring and drawing helpers for a tubing system. CheckTubeOverlap splits two orthogonal
' polylines into vertical and horizontal segments and tests collinear ones for overlap, while
' IndoorUnitChangeCheck, isTCEU0_10V and SplCondi_forSHRMu_FsConnect are read-only predicates over
' fixed data and the tube/branch graph. EnumSwitchConnectedIndoorUnits walks power-wiring links
' recursively into one shared list. RefreshJointIMS keeps the _jointIMS reducer/expander images in
' step with the tubes tagged on the first outdoor unit shape's function points, which
' SetIMSOutdoorUnitFunctionPoint lays out in a vertical column. GetPACUnits tears down the unit,
' indoor unit and comment shapes on _sdoPage and rebuilds them from _largePACDetail.
Imports Belnedex.DrawingObjects

Partial Public Class TubingSystem
    Inherits DocumentDataCountKeyObjectItemBase(Of TubingSystems, TubingSystem)

    '5-16大型PAC用追加


    Private Function CheckTubeOverlap(ByVal tb1 As SdoShape, ByVal tb2 As SdoShape) As Boolean
        ' Returns True when any vertical or horizontal segment of one shape lies on the same line
        ' as a segment of the other and an endpoint of one falls strictly inside the other's span;
        ' shapes with fewer than two vertices yield no segments and give False.
        Dim result As Boolean = False
        ' Segments are keyed by their fixed coordinate (X for vertical, Y for horizontal), so only
        ' the first segment found on each line is kept and later ones on the same line are
        ' ignored.
        Dim vLines1 As New Dictionary(Of Double, Double())
        Dim hLines1 As New Dictionary(Of Double, Double())
        Dim vLines2 As Dictionary(Of Double, Double())
        Dim hLines2 As Dictionary(Of Double, Double())

        For i As Integer = 0 To tb1.Vertexes.Count - 2
            Dim p1 As SdoPoint = tb1.Vertexes.Item(i)
            Dim p2 As SdoPoint = tb1.Vertexes.Item(i + 1)
            ' Diagonal and zero-length segments match neither test and are skipped, so only
            ' axis-aligned runs take part in the comparison.
            If p1.X = p2.X AndAlso p1.Y <> p2.Y AndAlso Not vLines1.ContainsKey(p1.X) Then
                vLines1.Add(p1.X, New Double() {p1.Y, p2.Y})
            End If
            If p1.Y = p2.Y AndAlso p1.X <> p2.X AndAlso Not hLines1.ContainsKey(p1.Y) Then
                hLines1.Add(p1.Y, New Double() {p1.X, p2.X})
            End If
        Next

        vLines2 = New Dictionary(Of Double, Double())
        hLines2 = New Dictionary(Of Double, Double())
        For j As Integer = 0 To tb2.Vertexes.Count - 2
            Dim p1 As SdoPoint = tb2.Vertexes.Item(j)
            Dim p2 As SdoPoint = tb2.Vertexes.Item(j + 1)
            If p1.X = p2.X AndAlso p1.Y <> p2.Y AndAlso Not vLines2.ContainsKey(p1.X) Then
                vLines2.Add(p1.X, New Double() {p1.Y, p2.Y})
            End If
            If p1.Y = p2.Y AndAlso p1.X <> p2.X AndAlso Not hLines2.ContainsKey(p1.Y) Then
                hLines2.Add(p1.Y, New Double() {p1.X, p2.X})
            End If
        Next

        ' The four passes stop at the first hit, and later passes are skipped once result is True.
        If Not result Then
            For Each kv In vLines1
                If vLines2.ContainsKey(kv.Key) Then
                    Dim minV As Double = Math.Min(vLines2(kv.Key)(0), vLines2(kv.Key)(1))
                    Dim maxV As Double = Math.Max(vLines2(kv.Key)(0), vLines2(kv.Key)(1))
                    ' Comparisons are strict, so segments that only touch at an end do not count:
                    ' 0..30 against 30..60 gives False, and two identical spans such as 0..30 and
                    ' 0..30 also give False because neither endpoint is strictly inside.
                    If (kv.Value(0) > minV AndAlso kv.Value(0) < maxV) OrElse (kv.Value(1) > minV AndAlso kv.Value(1) < maxV) Then
                        result = True
                        Exit For
                    End If
                End If
            Next
        End If

        If Not result Then
            For Each kv In hLines1
                If hLines2.ContainsKey(kv.Key) Then
                    Dim minV As Double = Math.Min(hLines2(kv.Key)(0), hLines2(kv.Key)(1))
                    Dim maxV As Double = Math.Max(hLines2(kv.Key)(0), hLines2(kv.Key)(1))
                    If (kv.Value(0) > minV AndAlso kv.Value(0) < maxV) OrElse (kv.Value(1) > minV AndAlso kv.Value(1) < maxV) Then
                        result = True
                        Exit For
                    End If
                End If
            Next
        End If

        If Not result Then
            ' The reverse passes catch a tb2 segment nested wholly inside a tb1 segment: tb1 at
            ' 0..100 and tb2 at 20..40 fail the first pass (0 and 100 are outside 20..40), but
            ' here 20 lies inside 0..100, so result becomes True.
            For Each kv In vLines2
                If vLines1.ContainsKey(kv.Key) Then
                    Dim minV As Double = Math.Min(vLines1(kv.Key)(0), vLines1(kv.Key)(1))
                    Dim maxV As Double = Math.Max(vLines1(kv.Key)(0), vLines1(kv.Key)(1))
                    If (kv.Value(0) > minV AndAlso kv.Value(0) < maxV) OrElse (kv.Value(1) > minV AndAlso kv.Value(1) < maxV) Then
                        result = True
                        Exit For
                    End If
                End If
            Next
        End If

        If Not result Then
            For Each kv In hLines2
                If hLines1.ContainsKey(kv.Key) Then
                    Dim minV As Double = Math.Min(hLines1(kv.Key)(0), hLines1(kv.Key)(1))
                    Dim maxV As Double = Math.Max(hLines1(kv.Key)(0), hLines1(kv.Key)(1))
                    If (kv.Value(0) > minV AndAlso kv.Value(0) < maxV) OrElse (kv.Value(1) > minV AndAlso kv.Value(1) < maxV) Then
                        result = True
                        Exit For
                    End If
                End If
            Next
        End If

        Return result
    End Function

    Public Function CheckAddShape(ByVal masterKey As Integer, ByVal type As ObjectTypeKeys) As Boolean
        Return False
    End Function

    ''' <summary>
    ''' Returns the first fixed indoor unit whose model name equals iuModelName and whose
    ''' SystemDivisions holds ouDivisionKey, or Nothing if none matches.
    ''' </summary>
    Public Function IndoorUnitChangeCheck(ByVal ouDivisionKey As Integer, ByVal iuModelName As String) As FixedIndoorUnit
        For Each fiu As FixedIndoorUnit In FixedDatas.IndoorUnits
            If fiu.SystemDivisions.ContainsKey(ouDivisionKey) AndAlso iuModelName = fiu.ModelName Then
                Return fiu
            End If
        Next
        Return Nothing
    End Function

    Public Function isTCEU0_10V() As Boolean
        Dim result As Boolean = False
        ' Needs at least one outdoor unit and exactly one indoor unit with a master division,
        ' otherwise the result stays False.
        If _outdoorUnits.Any AndAlso _indoorUnits.Count = 1 Then
            Dim division As FixedIndoorUnitDivision = _indoorUnits.First.MasterDivision
            If division IsNot Nothing Then
                ' The VRF test is checked first, so when IsVRF is True the LC branch is never
                ' reached, even if IsLC is also True.
                If IsVRF Then
                    If DxIfType = GlobalModule.DxIFType.None Then
                        result = (division.TypeEnum = 4)
                    End If
                ElseIf IsLC Then
                    result = (division.TypeEnum = 8 AndAlso division.Key = 1010)
                End If
            End If
        End If
        Return result
    End Function

    Public Function SplCondi_forSHRMu_FsConnect() As Boolean
        Dim result As Boolean = False
        Dim ouMaster As FixedOutdoorUnit = GetSystemOuMaster()
        ' Matches only this exact graph: the main tube has one outgoing item, that item is a
        ' Branch with exactly two outputs, each output is a Tube with exactly one output, and both
        ' of those are FlowSelectors. A master that is missing or has SetFlag set gives False.
        If ouMaster IsNot Nothing AndAlso Not ouMaster.SetFlag AndAlso MainTube IsNot Nothing AndAlso MainTube.OutItems.Count = 1 Then
            Dim br As Branch = TryCast(MainTube.OutItems(0), Branch)
            If br IsNot Nothing AndAlso br.OutItems.Count = 2 Then
                Dim tb1 As Tube = TryCast(br.OutItems(0), Tube)
                Dim tb2 As Tube = TryCast(br.OutItems(1), Tube)
                If tb1 IsNot Nothing AndAlso tb1.OutItems.Count = 1 AndAlso tb2 IsNot Nothing AndAlso tb2.OutItems.Count = 1 Then
                    Dim fs1 As FlowSelector = TryCast(tb1.OutItems(0), FlowSelector)
                    Dim fs2 As FlowSelector = TryCast(tb2.OutItems(0), FlowSelector)
                    If fs1 IsNot Nothing AndAlso fs2 IsNot Nothing Then
                        result = True
                    End If
                End If
            End If
        End If
        Return result
    End Function

    ''' <summary>
    ''' Depth-first walk along PWOutItems that collects indoor units into one list. Every recursive
    ''' call passes the same iList down, so all levels add to it, and the caller gets back that same
    ''' instance.
    ''' </summary>
    Private Function EnumSwitchConnectedIndoorUnits(ByVal startObj As Object, Optional ByVal iList As List(Of IndoorUnit) = Nothing) As List(Of IndoorUnit)
        If iList Is Nothing Then
            iList = New List(Of IndoorUnit)
        End If
        Dim objType As ObjectTypeKeys = GetObjectType(startObj)
        Select Case objType
            ' Outdoor and indoor units follow only their first power output, while wires and
            ' switches below fan out to every output.
            Case ObjectTypeKeys.室外機
                Dim ou As OutdoorUnit = CType(startObj, OutdoorUnit)
                If ou.PWOutItems.Count > 0 Then
                    EnumSwitchConnectedIndoorUnits(ou.PWOutItems(0), iList)
                End If
            Case ObjectTypeKeys.室内機
                Dim iu As IndoorUnit = CType(startObj, IndoorUnit)
                ' Indoor units without a master, or whose master is a total heat exchange unit,
                ' are not collected, but the walk still continues past them along their power
                ' output.
                If iu.Master(False) IsNot Nothing AndAlso Not iu.Master(False).IsTotalHeadExchangeUnit Then
                    iList.Add(iu)
                End If
                If iu.PWOutItems.Count > 0 Then
                    EnumSwitchConnectedIndoorUnits(iu.PWOutItems(0), iList)
                End If
            Case ObjectTypeKeys.電源配線
                Dim pw As PowerWire = CType(startObj, PowerWire)
                For i As Integer = 0 To pw.PWOutItems.Count - 1
                    EnumSwitchConnectedIndoorUnits(pw.PWOutItems(i), iList)
                Next
            Case ObjectTypeKeys.電源開閉器
                Dim ps As PowerSwitch = CType(startObj, PowerSwitch)
                For i As Integer = 0 To ps.PWOutItems.Count - 1
                    EnumSwitchConnectedIndoorUnits(ps.PWOutItems(i), iList)
                Next
        End Select
        Return iList
    End Function

    Public Sub RefreshJointIMS()
        Dim newPin As SdoPoint
        Dim movePin As SdoPoint
        Dim ouShape As SdoShape
        ' When IMS is off, no joints exist, no outdoor unit exists, or the first unit has no
        ' shape, every visible joint image is removed from the page and nothing is drawn.
        If Not IsIMS OrElse _jointIMS Is Nothing OrElse _jointIMS.Count <= 0 OrElse Me.OutdoorUnits.Count <= 0 OrElse Me.OutdoorUnits.First.Shape Is Nothing Then
            If _jointIMS IsNot Nothing Then
                For Each jnt In _jointIMS
                    If jnt.VisibleFlag Then
                        jnt.Remove(_sdoPage)
                    End If
                Next
                Return
            End If
        Else
            ouShape = Me.OutdoorUnits.First.Shape
            ' Exactly five joints are indexed, so _jointIMS must hold at least five entries here.
            ' Joint idx pairs with function point idx of the outdoor unit shape.
            For idx As Integer = 0 To 4
                Dim joint As JointIMS = _jointIMS(idx)
                ' A hidden joint gets a new image only when its function point is tagged with a
                ' tube that has a shape and carries the expander or reducer flag.
                If Not joint.VisibleFlag Then
                    If idx < ouShape.FunctionPoints.Count Then
                        Dim fp As SdoFunctionPoint = ouShape.FunctionPoints(idx)
                        If fp.Tag IsNot Nothing AndAlso GetObjectType(fp.Tag) = ObjectTypeKeys.配管 Then
                            Dim tb As Tube = CType(fp.Tag, Tube)
                            If tb IsNot Nothing AndAlso tb.Shape IsNot Nothing AndAlso (tb.IMS_AddExpander OrElse tb.IMS_AddReducer) Then
                                ' newPin is passed to GetTubeDirectionJoint and then used as the
                                ' pin of the new image, so the call must come before AddImage.
                                Dim dirKey As ReducerDirectionKeys = joint.GetTubeDirectionJoint(ouShape, tb.Shape, newPin)
                                joint.VisibleFlag = True
                                joint.JointType = JointIMS.Type.レデューサー
                                joint.Direction = dirKey
                                joint.FunctionPoint = fp
                                ' JointType is first set to reducer and then overwritten here, so
                                ' the expander flag wins when a tube has both flags.
                                If tb.IMS_AddExpander Then
                                    joint.JointType = JointIMS.Type.エキスパンダー
                                ElseIf tb.IMS_AddReducer Then
                                    joint.JointType = JointIMS.Type.レデューサー
                                End If
                                ' The image file name depends on JointType and Direction, so both
                                ' must be set before it is looked up.
                                Dim img As System.Drawing.Image = Me.Document.ImageManager.GetImage(joint.GetShapeFileName())
                                joint.Shape = SdoPage.Shapes.AddImage(newPin, img, 11)
                                ' The image is centred on the pin and locked against resizing and
                                ' moving, and its Tag points back to the joint so page code can
                                ' find it from the shape.
                                joint.Shape.PinType = SdoShapePinTypes.CenterMiddle
                                joint.Shape.SizeLocked = True
                                joint.Shape.MoveLocked = True
                                joint.Shape.Tag = joint
                                joint.Shape.Refresh()
                            End If
                        End If
                    End If
                ElseIf idx >= ouShape.FunctionPoints.Count Then
                    joint.Remove(_sdoPage)
                Else
                    Dim fp As SdoFunctionPoint = ouShape.FunctionPoints(idx)
                    If fp.Tag Is Nothing OrElse GetObjectType(fp.Tag) <> ObjectTypeKeys.配管 Then
                        joint.Remove(_sdoPage)
                    Else
                        Dim tb As Tube = CType(fp.Tag, Tube)
                        If tb Is Nothing Then
                            joint.Remove(_sdoPage)
                        Else
                            ' A tagged tube without a shape is looked up again in Me.Tubes by Key,
                            ' and fp.Tag is rewritten to the match, so later refreshes use that
                            ' instance.
                            If tb.Shape Is Nothing Then
                                For Each tb2 In Me.Tubes
                                    If tb2.Key = tb.Key Then
                                        fp.Tag = tb2
                                        tb = CType(fp.Tag, Tube)
                                        Exit For
                                    End If
                                Next
                            End If
                            ' A visible joint is removed if its tube still has no shape, is no
                            ' longer in the system, or has lost both flags. Otherwise its existing
                            ' shape is updated in place.
                            If tb.Shape Is Nothing Then
                                joint.Remove(_sdoPage)
                            ElseIf Not Me.Tubes.Contains(tb.Key) Then
                                joint.Remove(_sdoPage)
                            ElseIf Not tb.IMS_AddExpander AndAlso Not tb.IMS_AddReducer Then
                                joint.Remove(_sdoPage)
                            Else
                                Dim dirKey As ReducerDirectionKeys = joint.GetTubeDirectionJoint(ouShape, tb.Shape, movePin)
                                joint.Direction = dirKey
                                If tb.IMS_AddExpander Then
                                    joint.JointType = JointIMS.Type.エキスパンダー
                                ElseIf tb.IMS_AddReducer Then
                                    joint.JointType = JointIMS.Type.レデューサー
                                End If
                                Dim img As System.Drawing.Image = Me.Document.ImageManager.GetImage(joint.GetShapeFileName())
                                joint.Shape.Image = img
                                ' Width and height are reset to the image's own size because a new
                                ' image may differ in size from the old one.
                                joint.Shape.Width = img.Width
                                joint.Shape.Height = img.Height
                                joint.Shape.Pin = movePin
                                joint.Shape.Tag = joint
                                joint.Shape.Refresh()
                            End If
                        End If
                    End If
                End If
            Next
        End If
    End Sub

    Public Function SetIMSOutdoorUnitFunctionPoint(Optional ByVal baseShape As SdoShape = Nothing) As SdoShape
        Dim imageName As String = ""
        Dim sideImageName As String = ""
        Try
            If SetOutdoorUnit IsNot Nothing Then
                ' Image names come from SetOutdoorUnit when it is set, otherwise from the typical
                ' outdoor unit's master. Any exception leaves both names empty, and the method
                ' carries on.
                imageName = SetOutdoorUnit.ImageViewName(Me.Document.Properties.ShowTopView)
                sideImageName = SetOutdoorUnit.ImageViewName(False)
            Else
                imageName = Me.OutdoorUnits.Typical.Master.ImageViewName(Me.Document.Properties.ShowTopView)
                sideImageName = Me.OutdoorUnits.Typical.Master.ImageViewName(False)
            End If
        Catch ex As Exception
        End Try

        ' The default pin sits 100 above the bottom of the canvas height: with CanvasBlockCount_Y
        ' = 3 it is (100, 500).
        Dim pin As New SdoPoint(100, 200 * CanvasBlockCount_Y - 100)
        ' A Nothing baseShape creates a new outdoor unit image at the default pin; a supplied
        ' shape keeps its own pin, and the connect points are placed from that pin.
        Dim ouShape As SdoImageShape = CType(baseShape, SdoImageShape)
        If ouShape Is Nothing Then
            ouShape = SpgAddSdoImageShape(SdoPage.Shapes, pin, imageName, ObjectTypeKeys.室外機, ReservedLayerKeys.Unit, False)
        Else
            pin = ouShape.Pin
        End If

        ' topY is the shape's upper edge. In top view the side image's height is used instead, so
        ' the column starts at the same place in both views.
        Dim topY As Double = ouShape.Pin.Y - ouShape.Height * 0.5
        If Me.Document.Properties.ShowTopView Then
            topY = ouShape.Pin.Y - getOuShapeHeight(sideImageName) * 0.5
        End If
        ' Rounds up to the next multiple of 10: pin Y 500 and height 85 give topY 457.5 and baseY
        ' 460.
        Dim baseY As Double = Math.Ceiling(topY / 10) * 10

        ' One connect point per indoor unit, stacked 10 apart at the pin's X: three indoor units
        ' give Y values 460, 470 and 480. For counts outside 2 to 5, the existing function points
        ' are left untouched.
        If Me.IndoorUnits.Count = 2 Then
            ouShape.FunctionPoints.Clear()
            ouShape.FunctionPoints.Add(SdoFunctionPointTypes.ConnectPoint, pin.X, baseY, 0, False, False, "")
            ouShape.FunctionPoints.Add(SdoFunctionPointTypes.ConnectPoint, pin.X, baseY + 10, 0, False, False, "")
        ElseIf Me.IndoorUnits.Count = 3 Then
            ouShape.FunctionPoints.Clear()
            ouShape.FunctionPoints.Add(SdoFunctionPointTypes.ConnectPoint, pin.X, baseY, 0, False, False, "")
            ouShape.FunctionPoints.Add(SdoFunctionPointTypes.ConnectPoint, pin.X, baseY + 10, 0, False, False, "")
            ouShape.FunctionPoints.Add(SdoFunctionPointTypes.ConnectPoint, pin.X, baseY + 20, 0, False, False, "")
        ElseIf Me.IndoorUnits.Count = 4 Then
            ouShape.FunctionPoints.Clear()
            ouShape.FunctionPoints.Add(SdoFunctionPointTypes.ConnectPoint, pin.X, baseY, 0, False, False, "")
            ouShape.FunctionPoints.Add(SdoFunctionPointTypes.ConnectPoint, pin.X, baseY + 10, 0, False, False, "")
            ouShape.FunctionPoints.Add(SdoFunctionPointTypes.ConnectPoint, pin.X, baseY + 20, 0, False, False, "")
            ouShape.FunctionPoints.Add(SdoFunctionPointTypes.ConnectPoint, pin.X, baseY + 30, 0, False, False, "")
        ElseIf Me.IndoorUnits.Count = 5 Then
            ouShape.FunctionPoints.Clear()
            ouShape.FunctionPoints.Add(SdoFunctionPointTypes.ConnectPoint, pin.X, baseY, 0, False, False, "")
            ouShape.FunctionPoints.Add(SdoFunctionPointTypes.ConnectPoint, pin.X, baseY + 10, 0, False, False, "")
            ouShape.FunctionPoints.Add(SdoFunctionPointTypes.ConnectPoint, pin.X, baseY + 20, 0, False, False, "")
            ouShape.FunctionPoints.Add(SdoFunctionPointTypes.ConnectPoint, pin.X, baseY + 30, 0, False, False, "")
            ouShape.FunctionPoints.Add(SdoFunctionPointTypes.ConnectPoint, pin.X, baseY + 40, 0, False, False, "")
        End If
        Return ouShape
    End Function

    Private Function getOuShapeHeight(ByVal ImageName As String) As Double
        Dim height As Double
        Dim img As System.Drawing.Image = Me.Document.ImageManager.GetImage(ImageName)
        ' The base size grows 10 per step of OutdoorUnitZoom: zoom 2 gives 100. A landscape image
        ' is scaled by its aspect ratio, so 200x100 gives 50; square and portrait images give the
        ' full base size.
        Dim baseSize As Double = 80 + 10 * OutdoorUnitZoom
        If img.Width > img.Height Then
            height = baseSize * img.Height / img.Width
        Else
            height = baseSize
        End If
        Return height
    End Function

    ''' <summary>配管図面の設定を取得・設定します。</summary>
    Public Sub GetPACUnits(Optional ByVal savePin As Boolean = True)
        ' Default pins stack the three outdoor systems 200 apart from the bottom:
        ' _canvasBlockCount_Y = 4 gives y_1 = 800 and outdoor unit Y values of 700, 500 and 300.
        Dim y_1 As Double = _canvasBlockCount_Y * 200
        Dim pinOUs1 As New SdoPoint(500, y_1 - 100)
        Dim pinOUs2 As New SdoPoint(500, y_1 - 100 - 200)
        Dim pinOUs3 As New SdoPoint(500, y_1 - 100 - 400)
        Dim pinIU1 As New SdoPoint((100), 0)

        '5-18
        For Each pis In _largePACUnits

            Dim lpau = pis.Value
            lpau.SetUnit = Nothing
            lpau.OuBranches.Clear()
            lpau.OuTubes.Clear()
            lpau.BalancePipeSize = 0

            If lpau.Units.Any AndAlso Not lpau.Units.First.Shape Is Nothing Then
                If savePin Then
                    Select Case pis.Key
                        Case LargePACSysPos.System1
                            pinOUs1 = lpau.Units.First.Shape.Pin
                        Case LargePACSysPos.System2
                            pinOUs2 = lpau.Units.First.Shape.Pin
                        Case LargePACSysPos.System3
                            pinOUs3 = lpau.Units.First.Shape.Pin
                    End Select
                End If
                ' The shape is removed only if the page still holds it, and the reference is then
                ' cleared so no stale shape survives the rebuild.
                If _sdoPage.Shapes.Contains(lpau.Units.First.Shape) Then _sdoPage.Shapes.Remove(lpau.Units.First.Shape, True)
                lpau.Units.First.Shape = Nothing
            End If
            lpau.Units.Clear()
        Next


        '室内機の保持と削除
        Dim sousaList As New List(Of Comment)
        Dim shapeList As New List(Of SdoShape)
        For Each iu As IndoorUnit In _indoorUnits
            If Not iu.Shape Is Nothing Then
                If savePin Then
                    ' With several indoor units, the pin of the last one that had a shape is kept.
                    pinIU1 = iu.Shape.Pin
                End If
                If _sdoPage.Shapes.Contains(iu.Shape) Then _sdoPage.Shapes.Remove(iu.Shape, True)
                iu.Shape = Nothing
            End If

            ' ToList takes a snapshot of the comments that start at this unit, so removing them
            ' from _comments below does not disturb this collection.
            sousaList.AddRange(_comments.Where(Function(c1) c1.StartPointUnitKey = iu.Key).ToList)

        Next

        If sousaList.Any Then
            For Each c In sousaList
                If Not c.Shape Is Nothing Then
                    If _sdoPage.Shapes.Contains(c.Shape) Then
                        _sdoPage.Shapes.Remove(c.Shape, True)
                    End If
                    ' The shape's Tag is cleared after removal, so the detached shape no longer
                    ' points back to the comment.
                    c.Shape.Tag = Nothing
                End If
                c.Shape = Nothing
                ' Every shape on the page tagged as a contact point is gathered for removal,
                ' whatever comment it belongs to.
                shapeList.AddRange(_sdoPage.Shapes.Where(Function(sp) GetObjectType(sp.Tag) = ObjectTypeKeys.接点).ToList)
                _comments.Remove(c)
            Next

            For Each shap In shapeList
                _sdoPage.Shapes.Remove(shap, True)
            Next
        End If

        _indoorUnits.Clear()

        ' Without savePin, every comment and every text-tagged shape is also removed, not only
        ' those tied to indoor units.
        If Not savePin Then
            For Each c In _comments
                If Not c.Shape Is Nothing AndAlso _sdoPage.Shapes.Contains(c.Shape) Then
                    _sdoPage.Shapes.Remove(c.Shape, True)
                End If
            Next
            _comments.Clear()

            Dim groupId As New List(Of SdoShape)
            groupId.AddRange(_sdoPage.Shapes.Where(Function(sp) GetObjectType(sp.Tag) = ObjectTypeKeys.テキスト).ToList)
            For Each gi In groupId
                If _sdoPage.Shapes.Contains(gi) Then
                    _sdoPage.Shapes.Remove(gi, True)
                End If
            Next
        End If


        '室外機取得作業
        If Not _largePACDetail Is Nothing Then
            Dim ou As FixedOutdoorUnit = _largePACDetail.OutdoorUnit

            '5-18
            SetLargePACUnits(ou, pinOUs1, _largePACUnits(LargePACSysPos.System1))
            ' System 1 is always built, and Systems 2 and 3 only when SystemCount reaches 2 or 3,
            ' using either the saved pins or the defaults.
            If _largePACDetail.SystemCount > 1 Then
                SetLargePACUnits(ou, pinOUs2, _largePACUnits(LargePACSysPos.System2))
            End If
            If _largePACDetail.SystemCount > 2 Then
                SetLargePACUnits(ou, pinOUs3, _largePACUnits(LargePACSysPos.System3))
            End If

            ' A Y of 0 means no indoor unit pin was saved, so the unit is placed 100 per system
            ' above y_1: y_1 = 800 with two systems gives 600.
            If pinIU1.Y = 0 Then pinIU1.Y = y_1 - 100 * _largePACDetail.SystemCount
            ' One indoor unit is rebuilt from the large PAC detail, and its shape and the unit
            ' reference each other through Shape and Tag.
            Dim oui = _indoorUnits.Add
            oui.Master(False) = _largePACDetail.Indoorunit
            oui.MasterDivision = _largePACDetail.Indoorunit.Division
            Dim im = SpgAddSdoImageShape(_sdoPage.Shapes, pinIU1, _largePACDetail.Indoorunit.ImageName, ObjectTypeKeys.室内機, ReservedLayerKeys.Unit, False)
            oui.Shape = im
            im.Tag = oui

        End If

    End Sub



End Class
