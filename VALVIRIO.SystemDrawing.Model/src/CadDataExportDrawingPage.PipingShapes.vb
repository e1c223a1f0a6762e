' Turns piping model elements (branches, header joints, flow selectors, shutoff valves, risers and
' tubes) and unit DXF drawings into shapes on an SdoPage. Each Add method reads the model
' element's Shape geometry (its RectRegion and Pin), creates a matching page shape, assigns it a
' layer through InitializeShape, sets its Tag to itself and refreshes it. Branches are drawn by
' CreateBranch as either a T or a Y outline, and risers are built from a circle, an inner mark and
' arrows combined into one group. AddTube finds the shapes at both ends of a tube in _sysShapeDic,
' so the items a tube joins must already be in that dictionary when the tube is added.
Imports System.Drawing
Imports Belnedex.CadDrawing
Imports Belnedex.DrawingObjects
Imports VALVIRIO.SystemDrawing.Drawing

Partial Public Class CadDataExportDrawingPage

    ''' <summary>
    ''' Places a unit drawing at the position of shape, scaled to fit its width and height and
    ''' rotated to its angle. If the DXF cannot be loaded or copied, a plain rectangle of the same
    ''' size is used instead. xOffset and yOffset shift the placement point away from shape's Pin.
    ''' </summary>
    Private Function AddDxfFileShape(ByVal page As SdoPage, ByVal shape As SdoShape, ByVal dxfFileName As String, ByVal layerName As String, Optional ByVal xOffset As Double = 0, Optional ByVal yOffset As Double = 0) As Object

        Dim dxfFileShape As SdoShape = Nothing

        Dim shapeList As SdoShapeList = New SdoShapeList

        ' dxfFileName must not be Nothing, because its Length is read outside the Try. An empty
        ' name skips straight to the rectangle fallback.
        If dxfFileName.Length > 0 Then
            ' Any exception while loading or copying is swallowed. If it happens before the copy
            ' is assigned, shapeList stays empty and the fallback below runs.
            Try
                ' DXFファイルシェイプの追加。
                Dim cadFileShape As SdoShape = Me._unitDxfManager.CreateUnitShapeFromFileName(dxfFileName, "DETAIL")
                Dim newLayer As SdoLayer = page.Layers.ItemOfText(layerName)
                Dim newShapes As List(Of SdoLayer) = Nothing
                shapeList = page.Shapes.AddShapeCopy(cadFileShape, newLayer, newShapes, True)
            Catch ex As Exception

            End Try
        End If

        ' The fallback rectangle is built at the origin with shape's size. The loop below scales
        ' it and moves it onto the target point like any copied shape.
        If shapeList.Count() = 0 Then
            ' ローカルシェイプの追加。
            dxfFileShape = page.Shapes.AddRectangle(New SdoPoint(0, 0), New SdoPoint(shape.Width, shape.Height))
            shapeList.Add(dxfFileShape)
        End If

        ' Every resulting shape is put on IndoorUnitLayerName. This happens even for DXF copies
        ' that were first added to layerName.
        For Each itShape As SdoShape In shapeList
            InitializeShape(itShape, IndoorUnitLayerName)
            ' Only a shape that is its own TopMost is scaled, pinned and rotated. If several
            ' shapes are top level, each is placed at the same center and the last one is
            ' returned.
            If Object.ReferenceEquals(itShape, itShape.TopMost()) Then
                dxfFileShape = itShape
                ' The smaller of the two ratios keeps the aspect ratio and fits the drawing inside
                ' the target. For example, a 40x20 target and an 80x80 drawing give min(0.5, 0.25)
                ' = 0.25, which yields 20x20.
                Dim ratio As Double = Math.Min(shape.Width / dxfFileShape.RectRegion.Width, shape.Height / dxfFileShape.RectRegion.Height)
                Dim center As New SdoPoint(CDbl(shape.Pin.X) + xOffset, CDbl(shape.Pin.Y) + yOffset)
                dxfFileShape.ChangeScale(center, ratio, ratio)
                InitializeShape(dxfFileShape, IndoorUnitLayerName)
                dxfFileShape.Pin = center
                dxfFileShape.Angle = shape.Angle
                dxfFileShape.Tag = dxfFileShape
                dxfFileShape.Refresh()
            End If
        Next

        ' Nothing is returned when shapes were copied but none of them is top level.
        Return dxfFileShape

    End Function

    ''' <summary>
    ''' Draws a branch at the pin of the model branch's shape, using the T or Y outline chosen by
    ''' CreateBranch.
    ''' </summary>
    Private Function AddBranch(ByVal page As SdoPage, ByVal br As Branch) As SdoShape
        Dim branchShape As SdoShape = Nothing
        Dim master As FixedBranch = br.Master
        ' The outline is 10 smaller than the model region in each dimension. CreateBranch builds
        ' it around (0,0), so a 30x30 region gives a 20x20 outline that sits 5 inside each edge
        ' once pinned.
        Dim size As SdoSize = New SdoSize(br.Shape.RectRegion.Width - 10, br.Shape.RectRegion.Height - 10)

        branchShape = Me.CreateBranch(page, size, br)

        ' The outline's vertices are relative to the origin, so the position comes only from this
        ' Pin.
        branchShape.Pin = br.Shape.Pin
        branchShape.Tag = branchShape
        branchShape.Refresh()

        Dim showBranchName As Boolean = True

        ' No name label is drawn here: with the document's ShowBranchName property True, the
        ' branch's own comment, copied with the other comments, already names it.
        If br.OwnerCollection Is Nothing OrElse br.OwnerCollection.Document Is Nothing OrElse br.OwnerCollection.Document.Properties.ShowBranchName Then
            showBranchName = False
        End If

        If showBranchName AndAlso br.OwnerCollection.Document.Properties.ShowBranchName AndAlso br.Master IsNot Nothing Then
            Dim offset As Integer = 1
            ' 枝分岐位置の表示値。
            Dim branchNameTextShape As SdoTextShape = _
                page.Shapes.AddText(New SdoPoint(0, 0), br.Master.ModelName)
            InitializeShape(branchNameTextShape, BranchLayerName)
            Dim done As Boolean = False
            If Not done Then
                branchNameTextShape.PinType = SdoShapePinTypes.LeftTop
                branchNameTextShape.Pin = New SdoPoint(branchShape.Pin.X + branchShape.RectRegion.Width / 2 + offset, branchShape.Pin.Y - branchShape.RectRegion.Width / 2 - offset)
                branchNameTextShape.TextFontHeight = 10
                branchNameTextShape.Tag = branchShape
                branchNameTextShape.Refresh()
                Dim s = page.Shapes.Search(branchNameTextShape.RectRegion, branchNameTextShape)
                If s Is Nothing Then
                    done = True
                End If
            End If
            If Not done Then
                branchNameTextShape.PinType = SdoShapePinTypes.LeftBottom
                branchNameTextShape.Pin = New SdoPoint(branchShape.Pin.X + branchShape.RectRegion.Width / 2 + offset, branchShape.Pin.Y + branchShape.RectRegion.Width / 2 + offset)
                branchNameTextShape.Tag = branchShape
                branchNameTextShape.Refresh()
                Dim s = page.Shapes.Search(branchNameTextShape.RectRegion, branchNameTextShape)
                If s Is Nothing Then
                    done = True
                End If
            End If
            If Not done Then
                branchNameTextShape.PinType = SdoShapePinTypes.RightTop
                branchNameTextShape.Pin = New SdoPoint(branchShape.Pin.X - branchShape.RectRegion.Width / 2 - offset, branchShape.Pin.Y - branchShape.RectRegion.Width / 2 - offset)
                branchNameTextShape.Tag = branchShape
                branchNameTextShape.Refresh()
                Dim s = page.Shapes.Search(branchNameTextShape.RectRegion, branchNameTextShape)
                If s Is Nothing Then
                    done = True
                End If
            End If
            If Not done Then
                branchNameTextShape.PinType = SdoShapePinTypes.RightBottom
                branchNameTextShape.Pin = New SdoPoint(branchShape.Pin.X - branchShape.RectRegion.Width / 2 - offset, branchShape.Pin.Y + branchShape.RectRegion.Width / 2 + offset)
                branchNameTextShape.Tag = branchShape
                branchNameTextShape.Refresh()
            End If
            Me._subShapeDic.Add(branchNameTextShape, branchShape.Pin)
        End If

        Return branchShape
    End Function

    ''' <summary>
    ''' Chooses the outline from the branch's direction keys. Only the four Tees values produce a T,
    ''' oriented by the manual Direction. Every other Direction value falls through to a Y outline
    ''' oriented by AutomaticDirection.
    ''' </summary>
    Private Function CreateBranch(ByVal page As SdoPage, ByVal size As SdoSize, ByVal br As Branch) As SdoShape

        Dim branchShape As SdoShape = Nothing

        If br.Direction = ManualBranchDirectionKeys.Tees_Top OrElse _
           br.Direction = ManualBranchDirectionKeys.Tees_Right OrElse _
           br.Direction = ManualBranchDirectionKeys.Tees_Bottom OrElse _
           br.Direction = ManualBranchDirectionKeys.Tees_Left Then

            branchShape = Me.CreateTBranch(page, size, br.Direction)
        Else
            branchShape = CreateYBranch(page, size, br.AutomaticDirection)
        End If

        Return branchShape
    End Function

    ''' <summary>
    ''' Builds a closed triangle centered on (0,0). The apex sits at the middle of one edge and the
    ''' base spans the opposite edge, so the triangle widens toward the named direction.
    ''' </summary>
    Private Function CreateYBranch(ByVal page As SdoPage, ByVal size As SdoSize, ByVal direction As AutomaticBranchDirectionKeys) As SdoShape

        Dim branchShape As SdoPolylineShape = page.Shapes.AddRightAnglePolylineShape
        InitializeShape(branchShape, BranchLayerName)
        ' For Right with a 20x20 size, the vertices are (-10,0), (10,10) and (10,-10), giving an
        ' apex on the left and a base on the right. A direction not listed here adds no vertices.
        Select Case direction
            Case AutomaticBranchDirectionKeys.Right
                branchShape.Vertexes.Add(New SdoPoint(-1 * size.Width / 2, 0))
                branchShape.Vertexes.Add(New SdoPoint(size.Width / 2, size.Height / 2))
                branchShape.Vertexes.Add(New SdoPoint(size.Width / 2, -1 * size.Height / 2))
            Case AutomaticBranchDirectionKeys.Left
                branchShape.Vertexes.Add(New SdoPoint(size.Width / 2, 0))
                branchShape.Vertexes.Add(New SdoPoint(-1 * size.Width / 2, size.Height / 2))
                branchShape.Vertexes.Add(New SdoPoint(-1 * size.Width / 2, -1 * size.Height / 2))
            Case AutomaticBranchDirectionKeys.Up
                branchShape.Vertexes.Add(New SdoPoint(0, -1 * size.Height / 2))
                branchShape.Vertexes.Add(New SdoPoint(-1 * size.Width / 2, size.Height / 2))
                branchShape.Vertexes.Add(New SdoPoint(size.Width / 2, size.Height / 2))
            Case AutomaticBranchDirectionKeys.Down
                branchShape.Vertexes.Add(New SdoPoint(0, size.Height / 2))
                branchShape.Vertexes.Add(New SdoPoint(-1 * size.Width / 2, -1 * size.Height / 2))
                branchShape.Vertexes.Add(New SdoPoint(size.Width / 2, -1 * size.Height / 2))
        End Select

        ' Closing the polyline joins the third vertex back to the first, which completes the
        ' triangle without repeating a point.
        branchShape.Closed = True
        branchShape.Refresh()

        Return branchShape
    End Function

    ''' <summary>
    ''' Builds a T outline centered on (0,0) with its stem on the +Y side, then rotates it for the
    ''' other three directions.
    ''' </summary>
    Private Function CreateTBranch(ByVal page As SdoPage, ByVal size As SdoSize, ByVal direction As ManualBranchDirectionKeys) As SdoShape

        Dim branchShape As SdoPolylineShape = page.Shapes.AddRightAnglePolylineShape
        InitializeShape(branchShape, BranchLayerName)

        ' For a 20x20 size, the eight vertices are (5,10), (5,5), (10,5), (10,-5), (-10,-5),
        ' (-10,5), (-5,5) and (-5,10). The bar is full width and spans y -5..5, and the stem is
        ' half width and rises to y=10.
        branchShape.Vertexes.Add(New SdoPoint(size.Width / 4, size.Height / 2))
        branchShape.Vertexes.Add(New SdoPoint(size.Width / 4, size.Height / 4))
        branchShape.Vertexes.Add(New SdoPoint(size.Width / 2, size.Height / 4))
        branchShape.Vertexes.Add(New SdoPoint(size.Width / 2, -size.Height / 4))
        branchShape.Vertexes.Add(New SdoPoint(-size.Width / 2, -size.Height / 4))
        branchShape.Vertexes.Add(New SdoPoint(-size.Width / 2, size.Height / 4))
        branchShape.Vertexes.Add(New SdoPoint(-size.Width / 4, size.Height / 4))
        branchShape.Vertexes.Add(New SdoPoint(-size.Width / 4, size.Height / 2))

        ' Tees_Top has no case, so it keeps the angle the new shape starts with.
        Select Case direction
            Case ManualBranchDirectionKeys.Tees_Bottom
                ' TEESの向きは通常上向き(モデル図参照)と同じ末端数での上下左右を図の参照
                ' 矢印の向きになるように回転(通常上向きをBottomになるように180°回転)。
                branchShape.Angle = 180
            Case ManualBranchDirectionKeys.Tees_Left
                ' 矢印右向きは反時計回りに90°回転
                ' Left方向を向いている状態は右の図の通常の右向きになっているので上向きになるように回転
                branchShape.Angle = 90
            Case ManualBranchDirectionKeys.Tees_Right
                ' 矢印左向きは右の図の通常の左向きになっているので上向きになるように回転
                branchShape.Angle = -90
        End Select

        branchShape.Closed = True
        branchShape.Refresh()

        Return branchShape
    End Function

    ''' <summary>
    ''' Copies the header joint's rectangle corners and pin onto the header layer. AddShutoffValve
    ''' below follows the same steps with its own layer.
    ''' </summary>
    Private Function AddHeader(ByVal page As SdoPage, ByVal hj As HeaderJoint) As SdoShape
        Dim headerShape As SdoRectangleShape = page.Shapes.AddRectangle(hj.Shape.RectRegion.ToPoint1, hj.Shape.RectRegion.ToPoint2)
        InitializeShape(headerShape, HeaderLayerName)
        headerShape.Pin = hj.Shape.Pin
        headerShape.Tag = headerShape
        headerShape.Refresh()
        Return headerShape
    End Function

    Private Function AddFlowSelector(ByVal page As SdoPage, ByVal fs As FlowSelector) As SdoShape
        Dim flowSelectorShape As SdoShape = page.Shapes.AddRectangle(fs.Shape.RectRegion.ToPoint1, fs.Shape.RectRegion.ToPoint2)
        ' A SeriesKey of 3 selects FlowSelectorLayerName. Any other value, not only a specific
        ' second series, selects FlowSelectorS4LayerName.
        If fs.Master.SeriesKey = 3 Then
            InitializeShape(flowSelectorShape, FlowSelectorLayerName)
        Else
            InitializeShape(flowSelectorShape, FlowSelectorS4LayerName)
        End If

        flowSelectorShape.Pin = fs.Shape.Pin
        flowSelectorShape.Tag = flowSelectorShape
        flowSelectorShape.Refresh()
        Return flowSelectorShape
    End Function

    Private Function AddShutoffValve(ByVal page As SdoPage, ByVal shv As ShutoffValve) As SdoShape
        Dim shutoffValveShape As SdoRectangleShape = page.Shapes.AddRectangle(shv.Shape.RectRegion.ToPoint1, shv.Shape.RectRegion.ToPoint2)
        InitializeShape(shutoffValveShape, ShutoffValveLayerName)
        shutoffValveShape.Pin = shv.Shape.Pin
        shutoffValveShape.Tag = shutoffValveShape
        shutoffValveShape.Refresh()
        Return shutoffValveShape
    End Function

    ''' <summary>
    ''' Draws a riser as a group made of a circle, an inner mark and one or two arrows. Nothing is
    ''' returned when the riser has neither an upper nor a lower riser.
    ''' </summary>
    Private Function AddRiser(ByVal page As SdoPage, ByVal rs As Riser) As SdoShape
        Dim riserShape As SdoShape
        Dim shapeList As SdoShapeList = New SdoShapeList
        Dim layerName As String = ""

        ' The layer follows the links: both links select the port layer, an upper link alone
        ' selects the up layer, and a lower link alone selects the down layer.
        If rs.GetUpperRiser() IsNot Nothing OrElse rs.GetLowerRiser() IsNot Nothing Then
            If rs.GetUpperRiser() IsNot Nothing AndAlso rs.GetLowerRiser() IsNot Nothing Then
                layerName = RiserPortLayerName
            ElseIf rs.GetUpperRiser() IsNot Nothing Then
                layerName = RiserUpLayerName
            ElseIf rs.GetLowerRiser() IsNot Nothing Then
                layerName = RiserDownLayerName
            End If

            Dim pt0 As SdoPoint = rs.Shape.Pin

            ' A Descent riser is drawn 5 units higher in Y than its pin, and the mark and arrows
            ' follow the moved center.
            If rs.Type = RISER_TYPE_ENUM.Descent Then
                pt0 = New SdoPoint(rs.Shape.Pin.X, rs.Shape.Pin.Y + 5)
            End If

            ' The radius is half the model width, so a width of 20 gives r = 10. Each arrow is r x
            ' r and sits 1.5r = 15 from the center.
            Dim r As Double = rs.Shape.RectRegion.Width / 2
            Dim circleShape As SdoShape = page.Shapes.AddCircle(pt0, r)
            InitializeShape(circleShape, layerName)
            circleShape.Refresh()
            shapeList.Add(circleShape)

            ' Adds the mark shapes into shapeList, so they end up in the same group as the circle.
            AddMarkInCircle(page, rs, pt0, r, layerName, shapeList)

            Dim size As New SdoSize(r, r)

            If rs.GetUpperRiser() IsNot Nothing Then
                ' The upper arrow sits at 45° around the circle and the lower arrow at 225°, which
                ' places them on opposite sides of the center.
                Dim pt As SdoPoint = SdoTools.GetCircleOnPoint(pt0, r * 1.5, SdoMath.Radians(45))
                shapeList.Add(AddArrow(page, pt, size, True, layerName))
            End If

            If rs.GetLowerRiser() IsNot Nothing Then
                Dim pt As SdoPoint = SdoTools.GetCircleOnPoint(pt0, r * 1.5, SdoMath.Radians(225))
                shapeList.Add(AddArrow(page, pt, size, False, layerName))
            End If
        End If

        ' Grouping happens only when something was drawn. The group then receives the same layer
        ' and its Tag is set to itself like the other shapes.
        If shapeList.Any AndAlso layerName.Length > 0 Then
            Dim groupShape As SdoGroupShape = page.Shapes.AddGroup(shapeList)
            groupShape.Tag = groupShape
            InitializeShape(groupShape, layerName)
            riserShape = groupShape
        Else
            riserShape = Nothing
        End If

        Return riserShape
    End Function

    ''' <summary>
    ''' Draws a filled triangle centered on pt that is size wide and tall. The fourth vertex repeats
    ''' the first, which closes the outline explicitly because this polyline is not marked Closed.
    ''' </summary>
    Private Function AddArrow(ByVal page As SdoPage, ByVal pt As SdoPoint, ByVal size As SdoSize, ByVal isUpper As Boolean, ByVal layerName As String) As SdoShape
        Dim arrowShape As SdoShape = page.Shapes.AddPolyline

        arrowShape.FillDraw = True

        ' The upper arrow has its apex at +Y and is green. The lower arrow has its apex at -Y and
        ' is red.
        If isUpper Then
            arrowShape.Vertexes.Add(New SdoPoint(pt.X, pt.Y + size.Height / 2))
            arrowShape.Vertexes.Add(New SdoPoint(pt.X + size.Width / 2, pt.Y - size.Height / 2))
            arrowShape.Vertexes.Add(New SdoPoint(pt.X - size.Width / 2, pt.Y - size.Height / 2))
            arrowShape.Vertexes.Add(New SdoPoint(pt.X, pt.Y + size.Height / 2))
            arrowShape.FillColor = System.Drawing.Color.Green
        Else
            arrowShape.Vertexes.Add(New SdoPoint(pt.X, pt.Y - size.Height / 2))
            arrowShape.Vertexes.Add(New SdoPoint(pt.X + size.Width / 2, pt.Y + size.Height / 2))
            arrowShape.Vertexes.Add(New SdoPoint(pt.X - size.Width / 2, pt.Y + size.Height / 2))
            arrowShape.Vertexes.Add(New SdoPoint(pt.X, pt.Y - size.Height / 2))
            arrowShape.FillColor = System.Drawing.Color.Red
        End If

        InitializeShape(arrowShape, layerName)
        arrowShape.Refresh()
        Return arrowShape
    End Function

    ''' <summary>
    ''' Adds the symbol inside a riser circle to shapeList. A riser with a Branch gets a different
    ''' symbol from the up/down marks.
    ''' </summary>
    Private Sub AddMarkInCircle(ByVal page As SdoPage, ByVal rs As Riser, center As SdoPoint, ByVal radius As Double, ByVal layerName As String, ByRef shapeList As SdoShapeList)

        ' A Branch takes priority over the upper and lower links. The Exit Sub skips the direction
        ' marks even when those links exist.
        If rs.Branch IsNot Nothing Then
            ' Circle mark
            Dim arcShape As SdoArcShape = page.Shapes.AddArc(New SdoPoint(center.X, CDbl(center.Y) + radius / 2), radius / 2, SdoMath.Radians(180), SdoMath.Radians(360))
            InitializeShape(arcShape, layerName)
            arcShape.Refresh()
            shapeList.Add(arcShape)

            ' vertical line mark
            Dim lineShape As SdoLineShape = page.Shapes.AddLine(center, New SdoPoint(center.X, center.Y - rs.Shape.RectRegion.Width / 4))
            InitializeShape(lineShape, layerName)
            lineShape.Refresh()
            shapeList.Add(lineShape)

            Exit Sub
        End If

        ' The marks fit in a square of side r around the center. Both links give a vertical bar of
        ' length r, drawn 2 wide.
        If rs.GetUpperRiser() IsNot Nothing AndAlso rs.GetLowerRiser() IsNot Nothing Then
            Dim lineShape As SdoShape = page.Shapes.AddLine(New SdoPoint(center.X, center.Y + radius / 2), New SdoPoint(center.X, center.Y - radius / 2))
            InitializeShape(lineShape, layerName)
            lineShape.Width = 2
            lineShape.ConstantWidth = 2
            lineShape.Refresh()
            shapeList.Add(lineShape)
        ElseIf rs.GetUpperRiser() IsNot Nothing Then
            ' An upper link alone gives an L through the top-left, bottom-left and bottom-right
            ' corners of that square.
            Dim polylineShape As SdoShape = page.Shapes.AddPolyline
            polylineShape.Vertexes.Add(New SdoPoint(center.X - radius / 2, center.Y + radius / 2))
            polylineShape.Vertexes.Add(New SdoPoint(center.X - radius / 2, center.Y - radius / 2))
            polylineShape.Vertexes.Add(New SdoPoint(center.X + radius / 2, center.Y - radius / 2))
            InitializeShape(polylineShape, layerName)
            polylineShape.Width = 2
            polylineShape.ConstantWidth = 2
            polylineShape.Refresh()
            shapeList.Add(polylineShape)
        ElseIf rs.GetLowerRiser() IsNot Nothing Then
            ' A lower link alone gives the mirrored corner through the top-left, top-right and
            ' bottom-right corners.
            Dim polylineShape As SdoShape = page.Shapes.AddPolyline
            polylineShape.Vertexes.Add(New SdoPoint(center.X - radius / 2, center.Y + radius / 2))
            polylineShape.Vertexes.Add(New SdoPoint(center.X + radius / 2, center.Y + radius / 2))
            polylineShape.Vertexes.Add(New SdoPoint(center.X + radius / 2, center.Y - radius / 2))
            InitializeShape(polylineShape, layerName)
            polylineShape.Width = 2
            polylineShape.ConstantWidth = 2
            polylineShape.Refresh()
            shapeList.Add(polylineShape)
        End If

    End Sub

    ''' <summary>
    ''' Draws a tube as a polyline on the pipe layer. Its points come from the tube's shape, or from
    ''' sc when sc is supplied, and ProcessPointList adjusts them against the shapes at the tube's
    ''' two ends.
    ''' </summary>
    Private Function AddTube(ByVal page As SdoPage, ByVal tb As Tube, Optional ByRef sc As SdoPointCollection = Nothing) As SdoShape
        Dim tubeShape As SdoShape = page.Shapes.AddPolyline(page.Layers.ItemOfText(PipeLayerName).Key)
        InitializeShape(tubeShape, PipeLayerName)

        ' The point list is the WorkDatas of every line info, concatenated in list order.
        Dim listLineInfo As List(Of Tube.LineInfo) = Tube.CreateLineInfoList(tb.Shape)

        Dim ps As SdoPointCollection = New SdoPointCollection

        For Each lineInfo As Tube.LineInfo In listLineInfo

            For idx As Integer = 0 To lineInfo.WorkDatas.Count() - 1
                ps.Add(lineInfo.WorkDatas.Item(idx))
            Next

        Next

        ' A supplied sc replaces the computed points entirely, and the same collection object is
        ' handed to ProcessPointList.
        If sc IsNot Nothing Then
            ps = sc
        End If

        Dim inShape As SdoShape = Nothing, outShape As SdoShape = Nothing

        ' Get Inshape
        If tb.IsMainTube Then

            ' A main tube starts at the typical outdoor unit of its tubing system rather than at
            ' an in-item.
            Dim iuObj As OutdoorUnit = tb.OwnerCollection.TubingSystem.OutdoorUnits.Typical

            Dim tubeSys As TubingSystem = tb.OwnerCollection.TubingSystem

            ' In a large PAC system, the tube keys decide which of the three subsystems' typical
            ' unit is used. A main tube matching none of them keeps the system-wide typical unit.
            If tubeSys.isLargePAC Then
                If tb.Key = tubeSys.PacMainTube_1.Key Then
                    iuObj = tubeSys.LargePACUnits(LargePACSysPos.System1).Units.Typical
                ElseIf tb.Key = tubeSys.PacMainTube_2.Key Then
                    iuObj = tubeSys.LargePACUnits(LargePACSysPos.System2).Units.Typical
                ElseIf tb.Key = tubeSys.PacMainTube_3.Key Then
                    iuObj = tubeSys.LargePACUnits(LargePACSysPos.System3).Units.Typical
                End If
            End If

            ' When the unit has no shape in _sysShapeDic yet, inShape stays Nothing.
            If _sysShapeDic.ContainsKey(iuObj) Then
                inShape = _sysShapeDic.Item(iuObj)
            End If

        Else
            ' Only the first in-item and the first out-item are used as ends. Either end is
            ' Nothing when its list is empty or its shape is not in the dictionary.
            If tb.InItems.Count > 0 AndAlso _sysShapeDic.ContainsKey(tb.InItems(0)) Then
                inShape = _sysShapeDic.Item(tb.InItems(0))
            End If
        End If

        If tb.OutItems.Count > 0 AndAlso _sysShapeDic.ContainsKey(tb.OutItems(0)) Then
            outShape = _sysShapeDic.Item(tb.OutItems(0))
        End If

        ' Runs after both ends are resolved and before the points become the vertexes. Whatever ps
        ' holds afterwards is what gets drawn.
        Me.ProcessPointList(inShape, outShape, ps)

        tubeShape.Vertexes.AddRange(ps)
        tubeShape.Tag = tubeShape
        tubeShape.Refresh()

        Return tubeShape

    End Function

End Class
